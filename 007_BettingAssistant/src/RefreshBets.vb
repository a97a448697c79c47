''' <summary>
''' Keeps the bets of one betfairTabPage's market up to date (the tab's refreshBetsObj). Each
''' refresh reads the market's bets through its own exchAPI, adds the tab's fake (test) bets, keeps
''' the matched and the newly cancelled bets, and works out the bet that would green up each
''' selection and what the whole market would then make.
''' </summary>
Public Class RefreshBets

    ''' <summary>
    ''' The green-up (hedge) bet of one selection; betfairTabPage.marketProfitAndLoss holds an array
    ''' of them. betType is "B" or "L"; stake 0 means nothing to hedge.
    ''' </summary>
    Public Class ProfitAndLoss
        Public selecId As Integer
        Public selecName As String
        Public handicap As Double
        Public betType As String
        Public odds As Decimal
        Public stake As Decimal
    End Class

    ''' <summary>
    ''' Raised when bets that were unmatched at the last refresh are gone (cancelled or lapsed);
    ''' cancelledBets holds them as MUBet by betId, tabIndex is the tab's index in the main tab
    ''' control.
    ''' </summary>
    Public Shared Event cancelledBetsChanged(ByVal cancelledBets As Hashtable, ByVal tabIndex As Integer)

    ''' <summary>
    ''' Matched parts of the market's bets (MUBet by betId) and the bets cancelled since the last
    ''' refresh (MUBet by betId).
    ''' </summary>
    Public matchedBets As New Hashtable
    Public cancelledBets As New Hashtable
    ''' <summary>
    ''' GreenUpBet by "selectionId_handicap"; read under profitAndLossSync.
    ''' </summary>
    Public greenUpBets As New Hashtable
    Public profitAndLossSync As New Object
    Public lastUpdateTime As Date
    ''' <summary>
    ''' The bet ids of each placement whose bets are cancelled once one of them is matched (their
    ''' reason says "cancel after matched"); read under its own lock.
    ''' </summary>
    Public cancelAfterMatched As New List(Of List(Of Long))
    ''' <summary>
    ''' What the market makes on every outcome once every selection is greened up, and whether
    ''' any green-up bet reaches the minimum stake.
    ''' </summary>
    Public marketHedgeAmount As Decimal
    Public marketCanHedge As Boolean

    Private ReadOnly tb As betfairTabPage
    Private ReadOnly exchAPI As New exchAPI
    Private ReadOnly refreshSync As New Object
    Private ReadOnly fakeBets As New Hashtable
    Private ReadOnly fakeAvgPrices As New Hashtable
    Private nextFakeBetId As Long = -1
    Private unmatchedBets As New Hashtable
    Private disposed As Boolean
    Private lastBetsShown As String
    ''' <summary>
    ''' The market of the last refresh that read its bets, whose matched bets the next one compares.
    ''' </summary>
    Private matchedMarketId As String = ""

    Public Sub New(ByVal tb_ As betfairTabPage)
        tb = tb_
    End Sub

    ''' <summary>
    ''' Adds a fake bet on the tab's market that is never sent to the exchange; its id is
    ''' negative. sizeMatched of size is matched at avgPriceMatched, sizeCancelled is taken back
    ''' and the rest stays unmatched at price.
    ''' </summary>
    Public Function addFakeBet(ByVal selectionId As Integer, ByVal betType As BetTypeEnum, ByVal size As Double, ByVal price As Double, ByVal sizeMatched As Double, ByVal avgPriceMatched As Double, ByVal handicap As Double, ByVal sizeCancelled As Double) As Long
        Dim bet As New MUBet
        SyncLock refreshSync
            bet.betId = nextFakeBetId
            nextFakeBetId -= 1
            bet.betType = betType
            bet.marketId = CInt(Val(tb.currentMarketId))
            bet.selectionId = selectionId
            bet.handicap = handicap
            bet.requestedSize = size - sizeCancelled
            bet.requestedPrice = price
            bet.size = size - sizeCancelled - sizeMatched
            bet.price = price
            bet.sizeMatched = sizeMatched
            fakeAvgPrices.Add(bet.betId, avgPriceMatched)
            bet.placedDate = Now
            bet.betCategoryType = BetCategoryTypeEnum.E
            bet.betPersistenceType = BetPersistenceTypeEnum.NONE
            fakeBets.Add(bet.betId, bet)
        End SyncLock
        requestRefreshWait("addFakeBet", bet.betId.ToString)
        Return bet.betId
    End Function

    ''' <summary>
    ''' Takes back the unmatched stake of a fake bet.
    ''' </summary>
    Public Sub cancelFakeBet(ByVal id As Long)
        SyncLock refreshSync
            Dim bet As MUBet = fakeBets(id)
            If IsNothing(bet) Then Exit Sub
            bet.size = 0
            bet.requestedSize = bet.sizeMatched
        End SyncLock
        requestRefreshWait("cancelFakeBet", id.ToString)
    End Sub

    ''' <summary>
    ''' Refreshes the bets of the tab's current market now and returns when done; requestedBy and
    ''' detail only go to the diagnostic log. Concurrent requests run one after the other.
    ''' </summary>
    Public Sub requestRefreshWait(ByVal requestedBy As String, ByVal detail As String)
        If disposed Then Exit Sub
        Dim newlyCancelled As New Hashtable
        Dim newlyMatched As Boolean = False
        Dim shown As List(Of MUBet) = Nothing
        SyncLock refreshSync
            Try
                If verboseDiagnostic Then logDiagnostic(tb, "Bets refresh " & requestedBy & " " & detail)
                Dim marketId As String = tb.currentMarketId
                If marketId = "" Then Exit Sub
                Dim settledSelecIds As Hashtable = Nothing
                If Not IsNothing(tb.refreshPricesObj) Then settledSelecIds = tb.refreshPricesObj.exchAPI.settledSelecIds
                Dim resultCode As String = ""
                Dim bets() As MUBet = exchAPI.getCurrentBets(marketId, settledSelecIds, Nothing, tb.ausMarket, tb, My.Settings.betsTimeout, resultCode, False, False, tb.historicMarket, False)
                If resultCode = "ERROR" Or resultCode = "TIMEOUT" Then
                    logDiagnostic(tb, "Bets refresh of market " & marketId & " failed: " & resultCode)
                    Exit Sub
                End If

                Dim all As New List(Of MUBet)
                If Not IsNothing(bets) Then all.AddRange(bets)
                For Each fake As MUBet In fakeBets.Values
                    If fake.sizeMatched > 0 Then
                        Dim m As MUBet = fake.getClone
                        m.betStatus = BetStatusEnum.M
                        m.size = fake.sizeMatched
                        m.price = fakeAvgPrices(fake.betId)
                        all.Add(m)
                    End If
                    If fake.size > 0 Then
                        Dim u As MUBet = fake.getClone
                        u.betStatus = BetStatusEnum.U
                        all.Add(u)
                    End If
                Next

                Dim nowUnmatched As New Hashtable
                Dim wasMatched As Hashtable = If(marketId = matchedMarketId, matchedBets.Clone, Nothing)
                matchedMarketId = marketId
                matchedBets.Clear()
                For Each bet As MUBet In all
                    If bet.betStatus = BetStatusEnum.M Then
                        matchedBets(bet.betId) = bet
                        newlyMatched = newlyMatched Or (Not IsNothing(wasMatched) AndAlso (Not wasMatched.ContainsKey(bet.betId) OrElse bet.size > wasMatched(bet.betId).size))
                    ElseIf bet.betStatus = BetStatusEnum.U Then
                        nowUnmatched(bet.betId) = bet
                    End If
                Next
                For Each entry As DictionaryEntry In unmatchedBets
                    If Not nowUnmatched.ContainsKey(entry.Key) Then
                        Dim bet As MUBet = CType(entry.Value, MUBet).getClone
                        bet.betStatus = BetStatusEnum.C
                        bet.cancelledDate = Now
                        newlyCancelled(entry.Key) = bet
                    End If
                Next
                SyncLock cancelAfterMatched
                    For Each placement As List(Of Long) In cancelAfterMatched.ToArray
                        If Not placement.Any(Function(id) matchedBets.ContainsKey(id)) Then Continue For
                        cancelAfterMatched.Remove(placement)
                        For Each id As Long In placement.Where(Function(b) nowUnmatched.ContainsKey(b) And Not matchedBets.ContainsKey(b))
                            tb.cancelBetByRef(id.ToString, "Cancel after matched", False, Nothing)
                        Next
                    Next
                End SyncLock
                unmatchedBets = nowUnmatched
                cancelledBets.Clear()
                For Each entry As DictionaryEntry In newlyCancelled
                    cancelledBets(entry.Key) = entry.Value
                Next

                calcGreenUpBets()
                shown = all
                lastUpdateTime = Now
                If Not IsNothing(MainForm) AndAlso Not IsNothing(MainForm.server) Then MainForm.server.publishBets(tb, all)
            Catch ex As Exception
                logDiagnostic(tb, "Bets refresh error" & vbCrLf & ex.ToString)
            End Try
        End SyncLock
        If Not IsNothing(shown) Then showInTab(shown)
        If newlyCancelled.Count > 0 Then
            Dim tabIndex As Integer = -1
            If Not IsNothing(MainForm) Then tabIndex = MainForm.TabControl1.TabPages.IndexOf(tb)
            RaiseEvent cancelledBetsChanged(newlyCancelled, tabIndex)
        End If
        If newlyMatched Then tb.playAlert("Bet matched", My.Settings.matchedBetAlertEnabled, My.Settings.matchedBetAlertWAV)
    End Sub

    ''' <summary>
    ''' Works the green-up bets out again from the prices a prices refresh has just read, under
    ''' the lock of the bets refresh, which changes matchedBets.
    ''' </summary>
    Public Sub pricesRefreshed()
        SyncLock refreshSync
            calcGreenUpBets()
        End SyncLock
    End Sub

    ''' <summary>
    ''' For each selection with matched bets: win is what it makes if it wins, lose if it loses.
    ''' A selection that makes more on winning is greened up by laying (win - lose) / lay odds at
    ''' the best lay price, otherwise by backing (lose - win) / back odds at the best back price;
    ''' either way it then makes the same on both outcomes, and the market the sum of those.
    ''' </summary>
    Private Sub calcGreenUpBets()
        Dim win As New Hashtable
        Dim lose As New Hashtable
        For Each bet As MUBet In matchedBets.Values
            Dim key As String = bet.selectionId & "_" & bet.handicap
            If Not win.ContainsKey(key) Then
                win(key) = 0D
                lose(key) = 0D
            End If
            If bet.betType = BetTypeEnum.B Then
                win(key) += CDec(bet.size * (bet.price - 1))
                lose(key) -= CDec(bet.size)
            Else
                win(key) -= CDec(bet.size * (bet.price - 1))
                lose(key) += CDec(bet.size)
            End If
        Next

        Dim total As Decimal = 0
        Dim canHedge As Boolean = False
        Dim newGreenUp As New Hashtable
        For Each key As String In win.Keys
            Dim w As Decimal = win(key)
            Dim l As Decimal = lose(key)
            Dim parts() As String = key.Split("_")
            Dim pl As New GreenUpBet
            pl.selecId = CInt(parts(0))
            pl.handicap = getVal(parts(1))
            pl.selecName = tb.runnerName(pl.selecId)
            Dim prices As Object = Nothing
            If Not IsNothing(tb.marketPricesDecomp) Then prices = tb.marketPricesDecomp.runnerTable(pl.selecId & "_" & getVal(parts(1)))
            If w > l Then
                pl.betType = "L"
                If Not IsNothing(prices) Then pl.odds = prices.layOdds(0)
                If pl.odds > 0 Then pl.stake = Math.Round((w - l) / pl.odds, 2)
                total += w - pl.stake * (pl.odds - 1)
            Else
                pl.betType = "B"
                If Not IsNothing(prices) Then pl.odds = prices.backOdds(0)
                If pl.odds > 0 Then pl.stake = Math.Round((l - w) / pl.odds, 2)
                total += l - pl.stake
            End If
            If pl.stake >= sessMinStake And pl.stake > 0 Then canHedge = True
            newGreenUp(key) = pl
        Next

        SyncLock profitAndLossSync
            greenUpBets = newGreenUp
            marketHedgeAmount = Math.Round(total, 2)
            marketCanHedge = canHedge
        End SyncLock
    End Sub

    ''' <summary>
    ''' Writes the bets to the tab, on its thread: each runner's profit if it wins, over the matched
    ''' bets, to the Liability column, and the highest of them to highestProfit (what an auto
    ''' cash-out level must stay under); whether it has unmatched bets, and what its own bets make
    ''' if it wins and if it loses, to gridUnmatched, gridProfit and gridLiability; the bets to
    ''' BetsManData, one row a bet and state ("U" unmatched, "F" matched), and to the bets manager;
    ''' the level profit stakes that calcGreenUp works out from them, and the trades of trading
    ''' mode (followTrades). Then it tells the tab's bet engines (betsUpdated), with whether the
    ''' bets differ from those shown last.
    ''' </summary>
    Private Sub showInTab(ByVal bets As List(Of MUBet))
        Try
            If tb.InvokeRequired Then
                If tb.IsHandleCreated Then tb.Invoke(New Action(Of List(Of MUBet))(AddressOf showInTab), bets)
                Exit Sub
            End If
            Dim n As Integer = tb.BetsData.Rows.Count
            Dim unmatched(n - 1) As Boolean
            Dim ifWins(n - 1), ifLoses(n - 1) As Decimal
            For r As Integer = 0 To n - 1
                Dim row As DataRow = tb.BetsData.Rows(r)
                Dim profit As Decimal = 0
                For Each bet As MUBet In bets
                    Dim onRow As Boolean = row("SelectionId").ToString = bet.selectionId.ToString And getVal(row("SubMarket").ToString) = CDec(bet.handicap)
                    If bet.betStatus = BetStatusEnum.U Then unmatched(r) = unmatched(r) Or onRow
                    If bet.betStatus <> BetStatusEnum.M Then Continue For
                    Dim sign As Integer = If(bet.betType = BetTypeEnum.B, 1, -1)
                    Dim won As Decimal = sign * CDec(bet.size * (bet.price - 1))
                    profit += If(onRow, won, -sign * CDec(bet.size))
                    If onRow Then
                        ifWins(r) += won
                        ifLoses(r) -= sign * CDec(bet.size)
                    End If
                Next
                row("Liability") = Format(profit, "0.00")
                If r = 0 OrElse profit > tb.highestProfit Then tb.highestProfit = profit
            Next
            tb.gridUnmatched = unmatched
            tb.gridProfit = ifWins
            tb.gridLiability = ifLoses
            tb.BetsManData.BeginLoadData()
            tb.BetsManData.Rows.Clear()
            For Each bet As MUBet In bets
                tb.BetsManData.LoadDataRow(New Object() {bet.betId.ToString, If(bet.betStatus = BetStatusEnum.M, "F", "U"), tb.currentMarketId, bet.selectionId.ToString,
                                                         tb.runnerName(bet.selectionId), bet.handicap.ToString, bet.betType.ToString, bet.price.ToString, bet.size.ToString}, True)
            Next
            tb.BetsManData.EndLoadData()
            tb.lastBetsRefreshMarketId = CInt(Val(tb.currentMarketId))
            tb.showBetsManData()
            tb.calcGreenUp()
            tb.followTrades(bets)
            Dim betsShown As String = String.Join(";", bets.Select(Function(b) b.betId & b.betStatus.ToString & b.size & "@" & b.price))
            tb.raiseBetsUpdated(betsShown <> lastBetsShown)
            lastBetsShown = betsShown
            If tb.gridInterface.grid.Columns.Count > 0 Then tb.gridInterface.refreshCells()
        Catch ex As Exception
            logDiagnostic(tb, "Bets into the tab:" & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Ends the refreshing; later requests do nothing.
    ''' </summary>
    Public Sub dispose()
        SyncLock refreshSync
            disposed = True
            fakeBets.Clear()
            fakeAvgPrices.Clear()
            unmatchedBets.Clear()
        End SyncLock
    End Sub

    ''' <summary>
    ''' Writes the replies of the current orders that this refresher polled to the file.
    ''' </summary>
    Public Sub exportOrdersHistory(ByVal fName As String)
        exchAPI.exportBetfairOrdersHistory(fName)
    End Sub

End Class
