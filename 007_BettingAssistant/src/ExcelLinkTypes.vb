''' <summary>
''' A bet whose outcome goes to the Excel results sheet: its ref, the market and selection it was
''' placed on and whether the market is on the Australian exchange.
''' </summary>
Public Class ExcelResultBetId
    Public id As String
    Public marketId As String
    Public marketName As String
    Public selectionName As String
    Public ausMarket As Boolean

    Public Sub New(ByVal id_ As String, ByVal marketId_ As String, ByVal marketName_ As String, ByVal selectionName_ As String, ByVal ausMarket_ As Boolean)
        id = id_
        marketId = marketId_
        marketName = marketName_
        selectionName = selectionName_
        ausMarket = ausMarket_
    End Sub
End Class

''' <summary>
''' A bet placed by an Excel trigger, with the stake the trigger asked for (a below-minimum bet is
''' placed at another stake first). All of them are kept in placedBets by ref.
''' </summary>
Public Class ExcelPersistBet
    Public ref As String
    Public requestedStake As Decimal

    Public Shared ReadOnly placedBets As New Dictionary(Of String, ExcelPersistBet)

    Public Sub New(ByVal ref_ As String, ByVal requestedStake_ As Object)
        ref = ref_
        requestedStake = getVal(requestedStake_)
    End Sub

    ''' <summary>
    ''' Keeps the bet; a later bet of the same ref replaces the earlier one.
    ''' </summary>
    Public Shared Sub addNew(ByVal bet As ExcelPersistBet)
        SyncLock placedBets
            placedBets(bet.ref) = bet
        End SyncLock
    End Sub
End Class

''' <summary>
''' Cancels what is left unmatched of a bet after a delay in seconds (an Excel -F trigger), on a
''' background thread, and raises betFillOrKilled when it did.
''' </summary>
Public Class FillOrKill
    Public Shared Event betFillOrKilled(ByVal id As Long)

    Private ReadOnly ref As Long
    Private ReadOnly delay As Decimal
    Private ReadOnly tb As betfairTabPage

    Public Sub New(ByVal ref_ As Long, ByVal delaySeconds As Decimal, ByVal tb_ As betfairTabPage)
        ref = ref_
        delay = delaySeconds
        tb = tb_
        Dim t As New Threading.Thread(AddressOf killThread)
        t.IsBackground = True
        t.Start()
    End Sub

    Private Sub killThread()
        Try
            Threading.Thread.Sleep(CInt(delay * 1000))
            Dim resp As GetBetResp = tb.bf.getBet(ref, tb.ausMarket, False, 30000, False)
            If IsNothing(resp.bet) OrElse resp.bet.remainingSize <= 0 Then Exit Sub
            Dim canc As New CancelBets
            canc.betId = ref
            canc.cancelAmount = resp.bet.remainingSize
            Dim cancResp As CancelBetsResp = tb.bf.cancelBets({canc}, tb.currentMarketId, False, 0, tb.ausMarket, 30000)
            If Not IsNothing(cancResp.betResults) AndAlso (cancResp.betResults(0).resultCode = CancelBetsResultEnum.OK Or cancResp.betResults(0).resultCode = CancelBetsResultEnum.REMAINING_CANCELLED) Then
                logDiagnostic(tb, "Fill or kill cancelled the unmatched part of ref:" & ref.ToString, Nothing)
                RaiseEvent betFillOrKilled(ref)
            End If
        Catch ex As Exception
            logDiagnostic(tb, "Fill or kill error for ref:" & ref.ToString & ": " & ex.ToString, Nothing)
        End Try
    End Sub
End Class

''' <summary>
''' Gets a bet matched by moving it to the best price on offer every delay ms until nothing of it
''' is left unmatched (a chasing stop loss). Given no bet (ref 0), it first places the bet that
''' closes the position on the selection at equal profit whichever way it goes (an Excel CLOSE
''' trigger), then chases that. completed is set when it ends. The side is read from the bet
''' itself, so betType and matchedOffsetBetIds are not kept.
''' </summary>
Public Class FillOrUpdate
    Public completed As Boolean

    Private ref As Long
    Private ReadOnly selecId As Integer
    Private ReadOnly selecName As String
    Private ReadOnly marketId As Integer
    Private ReadOnly handicap As Decimal
    Private ReadOnly delay As Integer
    Private ReadOnly ausMarket As Boolean
    Private ReadOnly keepInPlay As Byte
    Private ReadOnly originalRef As Long
    Private ReadOnly tb As betfairTabPage

    Public Sub New(ByVal ref_ As Long, ByVal selecId_ As Integer, ByVal selecName_ As String, ByVal marketId_ As Integer, ByVal handicap_ As Decimal, ByVal delay_ As Integer,
                   ByVal ausMarket_ As Boolean, ByVal keepInPlay_ As Byte, ByVal betType_ As String, ByVal originalRef_ As Long, ByVal matchedOffsetBetIds_ As Hashtable, ByVal tb_ As betfairTabPage)
        ref = ref_
        selecId = selecId_
        selecName = selecName_
        marketId = If(marketId_ = 0, CInt(Val(tb_.currentMarketId)), marketId_)
        handicap = handicap_
        delay = delay_
        ausMarket = ausMarket_
        keepInPlay = keepInPlay_
        originalRef = originalRef_
        tb = tb_
        Dim t As New Threading.Thread(AddressOf fillThread)
        t.IsBackground = True
        t.Start()
    End Sub

    ''' <summary>
    ''' The best price on offer to a back ("B") or lay bet: the best back or lay odds of the
    ''' selection's row in the tab; 0 when the selection is not shown.
    ''' </summary>
    Private Function bestPrice(ByVal selection As Integer, ByVal type As String) As Decimal
        For r As Integer = 0 To tb.BetsData.Rows.Count - 1
            If CInt(Val(tb.BetsData.Rows(r)("SelectionId").ToString)) = selection Then
                Return getVal(tb.getOdds(tb.BetsData.Rows(r)(If(type = "B", "Back Odds 1", "Lay Odds 1")).ToString))
            End If
        Next
        Return 0
    End Function

    ''' <summary>
    ''' Places the bet that levels the selection's matched position at the best prices: with more
    ''' won if it wins than if it loses a lay, otherwise a back. False when there is nothing to
    ''' close or the bet is not placed.
    ''' </summary>
    Private Function placeClosingBet() As Boolean
        Dim resultCode As String = ""
        Dim bets() As MUBet = tb.bf.exchApi.getCurrentBets(marketId.ToString, Nothing, Nothing, ausMarket, tb, 30000, resultCode, True)
        Dim ifWin, ifLose As Decimal
        If Not IsNothing(bets) Then
            For Each b As MUBet In bets
                If IsNothing(b) OrElse b.selectionId <> selecId OrElse b.betStatus = BetStatusEnum.U Then Continue For
                If b.betType = BetTypeEnum.B Then
                    ifWin += CDec(b.size * (b.price - 1))
                    ifLose -= CDec(b.size)
                Else
                    ifWin -= CDec(b.size * (b.price - 1))
                    ifLose += CDec(b.size)
                End If
            Next
        End If
        If ifWin = ifLose Then Return False
        Dim bet As New PlaceExchBets
        bet.marketId = marketId
        bet.selectionId = selecId
        bet.handicap = handicap
        If ifWin > ifLose Then
            bet.betType = BetTypeEnum.L
            bet.price = bestPrice(selecId, "L")
        Else
            bet.betType = BetTypeEnum.B
            bet.price = bestPrice(selecId, "B")
        End If
        If bet.price <= 1 Then Return False
        bet.size = Math.Round(Math.Abs(ifWin - ifLose) / CDec(bet.price), 2)
        If keepInPlay = 1 Then bet.betPersistenceType = BetPersistenceTypeEnum.IP
        Dim resp As PlaceBetsResp = tb.bf.placeBets({bet}, False, 0, ausMarket, tb, 30000)
        If IsNothing(resp.betResults) OrElse Not resp.betResults(0).success Then Return False
        ref = resp.betResults(0).betId
        logDiagnostic(tb, "Closing bet placed for " & selecName & ", ref:" & ref.ToString & ", " & bet.betType.ToString & " " & bet.size.ToString & " @ " & bet.price.ToString, Nothing)
        Return True
    End Function

    Private Sub fillThread()
        Try
            If ref = 0 AndAlso Not placeClosingBet() Then Exit Try
            Do
                Threading.Thread.Sleep(delay)
                Dim resp As GetBetResp = tb.bf.getBet(ref, ausMarket, False, 30000, False)
                If IsNothing(resp.bet) OrElse resp.bet.remainingSize <= 0 OrElse resp.bet.betStatus = BetStatusEnum.C Then Exit Do
                Dim type As String = If(resp.bet.betType = BetTypeEnum.B, "B", "L")
                Dim price As Decimal = bestPrice(resp.bet.selectionId, type)
                If price <= 1 Or price = CDec(resp.bet.price) Then Continue Do
                Dim upd As New UpdateBets
                upd.betId = ref
                upd.selectionId = resp.bet.selectionId
                upd.handicap = resp.bet.handicap
                upd.betType = resp.bet.betType
                upd.oldPrice = resp.bet.price
                upd.newPrice = price
                upd.oldSize = resp.bet.remainingSize
                upd.newSize = resp.bet.remainingSize
                upd.oldBetPersistenceType = resp.bet.betPersistenceType
                upd.newBetPersistenceType = resp.bet.betPersistenceType
                Dim updResp As UpdateBetsResp = tb.bf.updateBets({upd}, marketId.ToString, False, 0, ausMarket, tb, 30000)
                If IsNothing(updResp.betResults) OrElse Not updResp.betResults(0).success Then Exit Do
                If updResp.betResults(0).newBetId.HasValue AndAlso updResp.betResults(0).newBetId.Value <> 0 Then ref = updResp.betResults(0).newBetId.Value
                logDiagnostic(tb, "Fill or update moved ref:" & ref.ToString & " (original ref:" & originalRef.ToString & ") to " & price.ToString, Nothing)
            Loop
        Catch ex As Exception
            logDiagnostic(tb, "Fill or update error for ref:" & ref.ToString & ": " & ex.ToString, Nothing)
        End Try
        completed = True
    End Sub
End Class
