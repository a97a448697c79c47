''' <summary>
''' Places, updates and cancels the bets that a tab, the ladder, Excel or a remote client asks
''' for.
''' </summary>
''' <remarks>
''' The caller fills the public fields and then runs backLaySelection, usually on its own thread.
''' One instance places one bet.
''' </remarks>
Public Class PlaceBets

    ''' <summary>
    ''' Called once a multiple-bet request has its results.
    ''' </summary>
    Public Delegate Sub multiBetCallBackDeleg(results As MultiBetResults)

    ''' <summary>
    ''' Raised before a live bet is changed, and after the change with the ref of the bet that
    ''' replaces it (0 when none).
    ''' </summary>
    Public Shared Event updateBetBegin(ByVal oldRef As Long)
    Public Shared Event updateBetEnd(ByVal oldRef As Long, ByVal newRef As Long, ByVal newRefselecName As String, ByVal stakeIncreased As Boolean, ByVal persistenceChanged As Boolean)
    ''' <summary>
    ''' Raised once a bet has been cancelled.
    ''' </summary>
    Public Shared Event betCancelled(ByVal id As Long)

    Public tabPage As betfairTabPage
    ''' <summary>
    ''' Row of the bet's selection in the tab's BetsData.
    ''' </summary>
    Public id As Integer
    ''' <summary>
    ''' "B" back or "L" lay.
    ''' </summary>
    Public bidType As String
    Public odds As String
    Public stake As String
    Public marketId As String
    Public selecIds As String
    Public subMarket As String
    Public marketType As String
    Public selection As String
    ''' <summary>
    ''' When set, the unmatched bets on this selection are cancelled before the bet is placed.
    ''' </summary>
    Public currentSelectionId As String = ""
    Public closeTrade As Boolean
    Public tickTrade As Boolean
    Public tradingMode As Boolean
    Public ausMarket As Boolean
    Public asianMarket As Boolean
    Public betsManDataRowCount As Integer
    Public betsDataRowCount As Integer
    ''' <summary>
    ''' Slot 0 holds the description of the bet for the logs and the last-action line.
    ''' </summary>
    Public multiBetDescription(0) As String

    ' Tick offset of the bet once matched; see TickOffset.
    Public tickOffsetValue As Integer
    Public ticksAsPerc As Boolean
    Public autoLevel As Boolean
    Public tickOffsetDelay As Decimal
    Public dontWaitOffsetMatch As Boolean
    Public tickOffsetFixedOdds As Decimal
    Public tickOffsetFillPerc As Integer

    ' Fill or kill: bfAPIFillKill asks the exchange to kill at once what does not match; otherwise
    ' the unmatched part is cancelled fillKillDelayValue seconds after placement.
    Public fillKillCheckBoxChecked As Boolean
    Public bfAPIFillKill As Boolean
    Public fillKillDelayValue As Decimal

    ' Stop loss, in ticks (stopLoss) or at fixed odds (stopLossOdds).
    Public stopLoss As Integer
    Public stopLossOdds As Decimal
    Public ticksAsPercStopLoss As Boolean
    Public slidingStopLoss As Boolean
    Public stopLossLevelLoss As Boolean
    Public chaseStopLoss As Boolean
    Public chaseStopLossDelay As Decimal
    Public stopLossCancelAtInPlay As Boolean

    ' Liability options of the place-bet dialog (customFillLiab, customCalcLiabAPI).
    Public fillLiability As Boolean
    Public calcLiabAPI As Boolean
    Public autoBetUpdate As AutoBet
    ''' <summary>
    ''' No last-action message for this bet.
    ''' </summary>
    Public silent As Boolean
    ''' <summary>
    ''' Starting price bet; with limitOdds the odds are its limit.
    ''' </summary>
    Public spBet As Boolean
    Public limitOdds As Boolean
    ''' <summary>
    ''' Persistence: 0 none, 1 keep in play, 2 SP in play, 3 keep with its tick offset kept in
    ''' play, 4 SP with its tick offset kept.
    ''' </summary>
    Public inPlayBetType As Byte
    Public callBack As BetCallBack
    Public token As String = ""
    ''' <summary>
    ''' Placement is tried again each second while the market is suspended.
    ''' </summary>
    Public resubmitOnSuspended As Boolean
    ''' <summary>
    ''' A copy of a bet for the linked account in slot mirrorBetId.
    ''' </summary>
    Public mirrorBet As Boolean
    Public mirrorBetId As Byte
    ''' <summary>
    ''' The pending row the bets manager shows until the placement has its answer.
    ''' </summary>
    Public betsManagerDataRow As DataGridViewRow

    ' cancelBetByRef: the bet, its description and the outcome.
    Public ref As String
    Public betDesc As String
    Public cancelBetSuccess As Boolean

    Private Delegate Sub createTickOffsetDeleg(ByVal betRef As Long)

    ''' <summary>
    ''' Places the bet and returns its ref, or "" when it was not placed. A stake below the
    ''' session minimum goes in at the minimum stake on odds that cannot match, the excess is
    ''' cancelled and the rest moved to the asked odds. The callback gets the outcome, a tick
    ''' offset or stop loss follows the bet, and the fill or kill delay cancels what is still
    ''' unmatched.
    ''' </summary>
    Public Function backLaySelection() As String

        Dim newRef As String = ""
        Dim bf As New BetfairAPI(False)
        Dim resp As PlaceBetsResp = Nothing
        Dim selecId As Integer = CInt(Val(selecIds))
        Dim desc As String = multiBetDescription(0)
        Dim callBackDone As Boolean = False
        Try
            If currentSelectionId <> "" Then tabPage.cancelUnmatched(False, currentSelectionId, "", True)

            Dim price As Decimal = getVal(odds)
            Dim size As Decimal = Math.Round(getVal(stake), 2)

            Dim bet As New PlaceExchBets
            bet.marketId = CInt(Val(marketId))
            bet.selectionId = selecId
            bet.handicap = getVal(subMarket)
            If bidType = "B" Then bet.betType = BetTypeEnum.B Else bet.betType = BetTypeEnum.L
            bet.price = price
            bet.size = size
            Select Case inPlayBetType
                Case 1, 3
                    bet.betPersistenceType = BetPersistenceTypeEnum.IP
                Case 2, 4
                    bet.betPersistenceType = BetPersistenceTypeEnum.SP
                Case Else
                    bet.betPersistenceType = BetPersistenceTypeEnum.NONE
            End Select
            If spBet Then
                If limitOdds Then bet.betCategoryType = BetCategoryTypeEnum.L Else bet.betCategoryType = BetCategoryTypeEnum.M
                bet.bspLiability = size
            Else
                bet.betCategoryType = BetCategoryTypeEnum.E
            End If
            bet.fillOrKill = fillKillCheckBoxChecked And bfAPIFillKill

            ' Below the minimum stake and the minimum payout the bet needs the three steps.
            Dim minPayout As Decimal = sessMinPayout
            If My.Settings.ignoreMinPayout Then minPayout = 100000000
            Dim belowMin As Boolean = Not spBet And size < sessMinStake And size * (price - 1) < minPayout
            If belowMin Then
                bet.size = sessMinStake
                If bet.betType = BetTypeEnum.B Then
                    bet.price = 1000
                Else
                    bet.price = calcMinStakeLayOdds(size, asianMarket)
                    If bet.price > price Then bet.price = 1.01
                End If
            End If

            Dim historicCallBack As BetCallBack = Nothing
            If tabPage.historicMarket Then historicCallBack = callBack
            Do
                resp = bf.placeBets({bet}, mirrorBet, mirrorBetId, ausMarket, tabPage, 30000, historicCallBack)
                If Not (resubmitOnSuspended And resp.errorCode = PlaceBetsErrorEnum.EVENT_SUSPENDED) Or tabPage.IsDisposed Then Exit Do
                Threading.Thread.Sleep(1000)
            Loop
            Dim placeDesc As String = desc
            If belowMin Then placeDesc = "Below minimum stake, " & If(bidType = "B", "back ", "lay ") & sessMinStake.ToString & " @ odds " & bet.price.ToString & " (" & desc & ")"
            Dim t As New UpdateTransCount(resp, New PlaceExchBets() {bet}, tabPage, {placeDesc}, CInt(bf.responseTime))

            Dim result As PlaceBetsResult = Nothing
            If Not IsNothing(resp.betResults) AndAlso resp.betResults.Length > 0 Then result = resp.betResults(0)
            Dim avgPrice As Decimal = 0
            Dim sizeMatched As Decimal = 0
            Dim resultCode As String
            If Not IsNothing(result) AndAlso result.success Then
                newRef = result.betId.ToString
                avgPrice = CDec(result.averagePriceMatched)
                sizeMatched = CDec(result.sizeMatched)
                resultCode = result.resultCode.ToString
                If belowMin Then
                    newRef = moveBelowMinBet(bf, result.betId, bet, size, price, desc)
                    sizeMatched = 0
                    avgPrice = 0
                    If newRef = "" Then resultCode = "STAKE_TOO_SMALL"
                End If
            ElseIf Not IsNothing(result) AndAlso result.resultCode <> PlaceBetsResultEnum.OK Then
                resultCode = result.resultCode.ToString
            Else
                resultCode = resp.errorCode.ToString
            End If

            If newRef <> "" Then
                If Not silent Then
                    If bidType = "B" Then
                        tabPage.updateActionLabel("Last action: Backed " & selection & " @ " & odds & " for " & currencySymbol & stake & " (" & desc & ")", Color.White)
                    Else
                        tabPage.updateActionLabel("Last action: Layed " & selection & " @ " & odds & " for " & currencySymbol & stake & " (" & desc & ")", Color.White)
                    End If
                End If
                ' In trading mode the bet opens a trade on its row, which the bets refresh follows
                ' (betfairTabPage.followTrades) until TakeLevelProfit closes it.
                If tradingMode And Not closeTrade And Not mirrorBet Then
                    Dim tradeRef As String = newRef
                    tabPage.Invoke(Sub()
                                       tabPage.BetsData.Rows(id)("BetRef") = tradeRef
                                       tabPage.BetsData.Rows(id)("RequestedStake") = stake
                                       tabPage.BetsData.Rows(id)("BetStatus") = If(bidType = "B", "1", "2")
                                   End Sub)
                End If
                If Not mirrorBet And (tickOffsetValue <> 0 Or tickOffsetFixedOdds <> 0 Or stopLoss <> 0 Or stopLossOdds <> 0) Then
                    MainForm.Invoke(New createTickOffsetDeleg(AddressOf createTickOffset), CLng(newRef))
                End If
                If fillKillCheckBoxChecked And Not bfAPIFillKill Then
                    Dim fillKillRef As String = newRef
                    Dim fk As New Threading.Thread(Sub() fillOrKill(fillKillRef))
                    fk.IsBackground = True
                    fk.Start()
                End If
            Else
                logDiagnostic(tabPage, "Bet not placed: " & desc & ", result: " & resultCode)
                If Not silent Then tabPage.updateActionLabel("Bet not placed: " & selection & " @ " & odds & " for " & currencySymbol & stake & " (" & resultCode & ")", Color.Red)
            End If

            ' In a historic market the replay stream answers the callback it was given.
            If Not IsNothing(callBack) And Not tabPage.historicMarket Then
                callBackDone = True
                callBack.invokeCallBack(CLng(Val(newRef)), selecId, avgPrice, sizeMatched, resultCode, token, tabPage.thisTabIndex)
            End If
        Catch ex As Exception
            logDiagnostic(tabPage, "backLaySelection error" & vbLf & ex.ToString)
            If Not IsNothing(callBack) And Not callBackDone And Not (tabPage.historicMarket And Not IsNothing(resp)) Then
                callBack.invokeCallBack(0, selecId, 0, 0, PlaceBetsErrorEnum.API_ERROR.ToString, token, tabPage.thisTabIndex)
            End If
        Finally
            removePendingRow()
        End Try
        Return newRef

    End Function

    ''' <summary>
    ''' Second and third steps of a bet below the minimum stake: cancels the part of the
    ''' placeholder above the asked stake, then moves the rest to the asked odds. Returns the ref
    ''' of the resulting bet, or "" when a step failed (the placeholder is then cancelled).
    ''' </summary>
    Private Function moveBelowMinBet(ByVal bf As BetfairAPI, ByVal placeholderRef As Long, ByVal bet As PlaceExchBets, ByVal size As Decimal, ByVal price As Decimal, ByVal desc As String) As String

        Dim cancelReq As New CancelBets
        cancelReq.betId = placeholderRef
        cancelReq.cancelAmount = sessMinStake - size
        Dim cancelResp As CancelBetsResp = bf.cancelBets({cancelReq}, marketId, mirrorBet, mirrorBetId, ausMarket, 30000)
        Dim t1 As New UpdateTransCount(cancelResp, New CancelBets() {cancelReq}, tabPage, {"Below minimum stake, cancel bet (" & desc & ")"}, CInt(bf.responseTime))
        If cancelResp.errorCode <> CancelBetsErrorEnum.OK OrElse IsNothing(cancelResp.betResults) OrElse cancelResp.betResults(0).resultCode <> CancelBetsResultEnum.REMAINING_CANCELLED Then
            ' Whatever is left of the placeholder goes.
            cancelReq.cancelAmount = 0
            cancelResp = bf.cancelBets({cancelReq}, marketId, mirrorBet, mirrorBetId, ausMarket, 30000)
            Dim t2 As New UpdateTransCount(cancelResp, New CancelBets() {cancelReq}, tabPage, {"Abort below minimum stake, cancel bet (" & desc & ")"}, CInt(bf.responseTime))
            Return ""
        End If

        Dim upd As New UpdateBets
        upd.betId = placeholderRef
        upd.selectionId = bet.selectionId
        upd.handicap = bet.handicap
        upd.betType = bet.betType
        upd.oldPrice = bet.price
        upd.newPrice = price
        upd.oldSize = size
        upd.newSize = size
        upd.oldBetPersistenceType = bet.betPersistenceType
        upd.newBetPersistenceType = bet.betPersistenceType
        Dim historicCallBack As BetCallBack = Nothing
        If tabPage.historicMarket Then historicCallBack = callBack
        RaiseEvent updateBetBegin(placeholderRef)
        Dim newRef As Long = 0
        Try
            Dim updResp As UpdateBetsResp = bf.updateBets({upd}, marketId, mirrorBet, mirrorBetId, ausMarket, tabPage, 30000, historicCallBack)
            Dim t3 As New UpdateTransCount(updResp, New UpdateBets() {upd}, tabPage, {"Below minimum stake, update odds from " & upd.oldPrice.ToString & " to " & price.ToString & " (" & desc & ")"}, CInt(bf.responseTime))
            If updResp.errorCode = UpdateBetsErrorEnum.OK AndAlso Not IsNothing(updResp.betResults) AndAlso updResp.betResults(0).success Then
                If updResp.betResults(0).newBetId.GetValueOrDefault <> 0 Then
                    newRef = updResp.betResults(0).newBetId.Value
                Else
                    newRef = updResp.betResults(0).betId
                End If
            End If
        Finally
            RaiseEvent updateBetEnd(placeholderRef, newRef, selection, False, False)
        End Try
        If newRef = 0 Then
            cancelReq.cancelAmount = 0
            cancelResp = bf.cancelBets({cancelReq}, marketId, mirrorBet, mirrorBetId, ausMarket, 30000)
            Dim t4 As New UpdateTransCount(cancelResp, New CancelBets() {cancelReq}, tabPage, {"Abort below minimum stake, cancel bet (" & desc & ")"}, CInt(bf.responseTime))
            Return ""
        End If
        Return newRef.ToString

    End Function

    ''' <summary>
    ''' Runs on the main thread: the tick offset and stop loss that follow the placed bet.
    ''' </summary>
    Private Sub createTickOffset(ByVal betRef As Long)

        ' Persistence 3 and 4 keep the offset bets in play as well (1 keep, 2 SP).
        Dim offsetKeep As Byte = 0
        If inPlayBetType = 3 Then offsetKeep = 1
        If inPlayBetType = 4 Then offsetKeep = 2
        Dim allowInPlay As Boolean = tabPage.marketInPlay Or offsetKeep <> 0
        Dim tOffset As New TickOffset(betRef, CInt(Val(selecIds)), selection, bidType, tickOffsetValue, 100, 100, tickOffsetDelay, tickOffsetFillPerc, ticksAsPerc, offsetKeep, allowInPlay, Not stopLossCancelAtInPlay, tickOffsetFixedOdds, autoLevel,
                                      stopLoss, stopLossLevelLoss, slidingStopLoss, ticksAsPercStopLoss, stopLossOdds, chaseStopLoss, chaseStopLossDelay, tabPage, dontWaitOffsetMatch)

    End Sub

    ''' <summary>
    ''' Waits the fill or kill delay, then cancels whatever of the bet is still unmatched.
    ''' </summary>
    Private Sub fillOrKill(ByVal betRef As String)

        Threading.Thread.Sleep(CInt(fillKillDelayValue * 1000))
        Dim pb As New PlaceBets
        pb.tabPage = tabPage
        pb.marketId = marketId
        pb.ref = betRef
        pb.ausMarket = ausMarket
        pb.mirrorBet = mirrorBet
        pb.mirrorBetId = mirrorBetId
        pb.betDesc = "Fill or kill, cancel unmatched (" & multiBetDescription(0) & ")"
        pb.cancelBetByRef()

    End Sub

    ''' <summary>
    ''' Cancels what is unmatched of the bet ref (a cancel amount of 0 takes back the whole
    ''' remainder). cancelBetSuccess is set when the exchange cancelled it; betCancelled is then
    ''' raised.
    ''' </summary>
    Public Sub cancelBetByRef()

        cancelBetSuccess = False
        Dim betId As Long = CLng(Val(ref))
        Try
            Dim bf As New BetfairAPI(False)
            Dim req As New CancelBets
            req.betId = betId
            req.cancelAmount = 0
            Dim cancelMarketId As String = marketId
            If cancelMarketId = "" Then cancelMarketId = tabPage.currentMarketId
            Dim resp As CancelBetsResp = bf.cancelBets({req}, cancelMarketId, mirrorBet, mirrorBetId, ausMarket, 30000)
            Dim t As New UpdateTransCount(resp, New CancelBets() {req}, tabPage, {betDesc}, CInt(bf.responseTime))
            If resp.errorCode = CancelBetsErrorEnum.OK AndAlso Not IsNothing(resp.betResults) AndAlso resp.betResults.Length > 0 Then
                Select Case resp.betResults(0).resultCode
                    Case CancelBetsResultEnum.OK, CancelBetsResultEnum.REMAINING_CANCELLED
                        cancelBetSuccess = True
                End Select
            End If
            If cancelBetSuccess Then
                RaiseEvent betCancelled(betId)
            Else
                logDiagnostic(tabPage, "Cancel of bet ref " & betId.ToString & " failed (" & betDesc & ")")
            End If
        Catch ex As Exception
            logDiagnostic(tabPage, "cancelBetByRef error, ref " & betId.ToString & vbLf & ex.ToString)
        End Try

    End Sub

    ''' <summary>
    ''' The answer is in, so the pending row goes from the bets manager.
    ''' </summary>
    Private Sub removePendingRow()

        Try
            Dim row As DataGridViewRow = betsManagerDataRow
            If IsNothing(row) Then Exit Sub
            Dim grid As BetsManagerGrid = TryCast(row.DataGridView, BetsManagerGrid)
            If IsNothing(grid) Then Exit Sub
            grid.BeginInvoke(New Action(Of DataGridViewRow)(AddressOf grid.removePendingBet), row)
        Catch ex As Exception
        End Try

    End Sub

End Class
