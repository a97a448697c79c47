Imports System.Threading

Partial Public Class Excel

    Private betPlacementPending As Boolean

    Private historicBetsProcessed As ManualResetEvent

    ''' <summary>
    ''' Places the rows first to last of betParams in one request. placeBetsArr, betDesc and
    ''' betResp.betResults are indexed by i - first, and betParams arrays are indexed by i. A
    ''' below-minimum stake is placed at min stake on placeholder odds. The excess is then
    ''' cancelled, and the remainder is moved to the requested odds by an update.
    ''' </summary>
    Private Sub multiBet(ByVal betParams As ExcelBetParams, ByVal first As Integer, ByVal last As Integer)

        ' enhanced bet placement where request is cancelled if bets are below minimum stake

        ' this procedure covers the following scenarios:

        '   MULTI-BET REQUESTED TO BE BELOW MINIMUM STAKE
        '       if there is only ONE new bet that is BELOW MIN-STAKE, then we place this bet at min-stake.  Bet is NOT cancelled.
        '       if there is ONLY ALREADY EXISTING BET(S), none below minimum stake, then nothing further occurs.
        '       if there is AT LEAST ONE BET JUST DONE requested at/above min stake, ALL OTHER NEW BETS are reduced below min stake, THEN ALL BETS cancelled (new and existing).
        '       if there is ONLY NEW BET(S), and AT LEAST ONE IS GREATER THAN MIN STAKE, we cancel those below and place those above.
        '       if cancellation of an already existing bet or just done bet fails for any reason, we abort.
        '       if any new bets are unsuccessful we abort and do NOT persist a duplicate bet if we have already done one.

        Dim i As Integer
        Dim j As Integer

        Dim betResp As PlaceBetsResp
        Dim placeBetsArr() As PlaceExchBets
        Dim updateBetsArr() As UpdateBets = Nothing
        Dim updateBetsUpdatedStake() As Decimal = Nothing
        Dim updateReqOdds() As Decimal = Nothing
        Dim updateBetsResp As UpdateBetsResp = Nothing
        Dim updateBetsIdx() As Integer = Nothing
        Dim totalResponseTime As Long
        Dim ref As String
        Dim betDesc() As String = New String(betParams.trigBetDescription.Length - 1) {}
        Dim updateBetDesc() As String = Nothing
        Dim errDetail As Boolean = False
        Dim betMatchCanc As Boolean = False
        Dim BSPIndicator As Boolean = False
        Dim BetOverMinStake As Boolean = False
        Dim cb As BetCallBack = Nothing

        Dim minStkSessLay As Decimal
        Dim minBetResp As CancelBetsResp
        Dim cancBetsArr() As CancelBets
        Dim updCount As Integer
        Try

            ' With ignoreMinPayout, the payout test below passes for any realistic stake, so stake
            ' alone decides the below-minimum route.
            Dim sessMinPayoutTemp As Decimal = sessMinPayout
            If My.Settings.ignoreMinPayout Then

                ' we replace session min payout with a very large sum.  This allows excel bet placement to go below min stake without any limitation
                ' (regardless of value of bet)

                sessMinPayoutTemp = 100000000

            End If

            ' The array holds last - first + 1 entries. Rows with zero stake leave their entry as
            ' Nothing.
            ReDim placeBetsArr(last - first)

            For i = first To last

                Dim backingOdds As Boolean = False

                ' initially set all bets to be not below minimum stake
                betParams.trigBelowMin(i) = False

                ' Later steps only fill an empty message, so each row starts with "".
                betParams.multiErrorMsg(i) = ""

                ' check if this multi-bet is a lay at 1.01 or a back at 1000

                If ((getVal(betParams.trigOdds(i)) = 1.01D And betParams.betType(i) = "L") Or (getVal(betParams.trigOdds(i)) = 1000 And betParams.betType(i) = "B")) Then

                    BSPIndicator = True

                End If

                If getVal(betParams.trigStake(i)) <> 0 Then

                    ' if min stake = 1.00 and we are excel betting at 1.01, we want to ensure bet is placed at 1.02

                    If (sessMinStake = 1D Or sessMinStake = 0.01D) AndAlso (getVal(betParams.trigOdds(i)) = 1.01D And getVal(betParams.trigStake(i)) >= 1.26D And getVal(betParams.trigStake(i)) <= 1.59D) Then

                        betParams.trigOdds(i) = "1.02"

                    End If

                    placeBetsArr(i - first) = New PlaceExchBets()
                    placeBetsArr(i - first).handicap = betParams.subMarket(i)
                    If betParams.betType(i) = "B" Then
                        placeBetsArr(i - first).betType = BetTypeEnum.B
                    Else
                        placeBetsArr(i - first).betType = BetTypeEnum.L
                    End If
                    placeBetsArr(i - first).price = getVal(betParams.trigOdds(i))
                    placeBetsArr(i - first).marketId = betParams.Market(i)
                    placeBetsArr(i - first).selectionId = betParams.selec(i)

                    ' Math.Round on Decimal rounds half to even, so 2.345 becomes 2.34.
                    placeBetsArr(i - first).size = Math.Round(getVal(betParams.trigStake(i)), 2)

                    ' if bet is BSP then wager = liability - ignore wager (set to zero at class instantiation)

                    If Not betParams.trigSP(i) Then

                        placeBetsArr(i - first).bspLiability = 0


                    Else
                        ' if bet is BSP then wager = liability - ignore wager (set to zero at class instantiation)

                        placeBetsArr(i - first).bspLiability = Math.Round(getVal(betParams.trigStake(i)), 2)

                        placeBetsArr(i - first).betCategoryType = BetCategoryTypeEnum.L

                    End If

                    ' Values 3 and 4 set no persistence on this request. They are only rewritten
                    ' to 1 and 2 in betParams for later use.
                    If betParams.keepBet(i) = 1 Then
                        placeBetsArr(i - first).betPersistenceType = BetPersistenceTypeEnum.IP
                    End If
                    If betParams.keepBet(i) = 2 Then
                        placeBetsArr(i - first).betPersistenceType = BetPersistenceTypeEnum.SP
                    End If
                    If betParams.keepBet(i) = 3 Then
                        betParams.keepBet(i) = 1
                    End If
                    If betParams.keepBet(i) = 4 Then
                        betParams.keepBet(i) = 2
                    End If

                    ' check to see if bet is appropriate for triggering a cancelled below-min-stake trade
                    ' ie is bet below min stake?  if so proceed below

                    If placeBetsArr(i - first).size < sessMinStake AndAlso (placeBetsArr(i - first).size * (placeBetsArr(i - first).price - 1) < sessMinPayoutTemp) Then

                        minStkSessLay = calcMinStakeLayOdds(Math.Round(getVal(betParams.trigStake(i)), 2), tb.asianMarket)

                        ' if the calc min-stake lay odds > triggered lay odds, reduce the price to 1.01

                        If betParams.betType(i) = "L" And minStkSessLay > getVal(betParams.trigOdds(i)) Then

                            ' For a lay whose trigger odds are below the calculated minimum, the
                            ' placeholder lay goes in at 1.01.
                            minStkSessLay = 1.01D

                        End If

                        ' set the bet to min stake before we make any alterations
                        placeBetsArr(i - first).size = sessMinStake
                        ' note that the bet is below min stake
                        ' we will be updating the stake to min stake, thus we have to be mindful that the total stake could take the bet above min stake
                        betParams.trigBelowMin(i) = True
                        ' Set whenever any row takes the below-minimum route. It drives the
                        ' historic callback handling and the final preProcess signal.
                        BetOverMinStake = True

                        If placeBetsArr(i - first).betType = BetTypeEnum.B Then

                            placeBetsArr(i - first).price = 1000

                            ' if the odds selected are higher than the triggered odds, reset odds to min odds required to allow for lay-min-stake

                            If minStkSessLay > getVal(betParams.trigOdds(i)) Then

                                ' For a back bet the stored trigger odds may be raised to the
                                ' calculated minimum. That raised value is what updateReqOdds
                                ' carries into the later price update.
                                betParams.trigOdds(i) = CStr(minStkSessLay)

                            End If

                            betDesc(i - first) = "Below minimum stake, back " & sessMinStake.ToString & " @ odds 1000 (" & betParams.trigBetDescription(i - first) & ")"

                        Else

                            placeBetsArr(i - first).price = minStkSessLay
                            betDesc(i - first) = "Below minimum stake, lay " & sessMinStake.ToString & " @ odds " & CStr(minStkSessLay) & " (" & betParams.trigBetDescription(i - first) & ")"

                        End If

                    Else

                        ' below aims to calculate min odds, if the calculated minimum stake lay odds > triggered odds

                        If placeBetsArr(i - first).size < 1.0# Then

                            minStkSessLay = calcMinStakeLayOdds(Math.Round(getVal(betParams.trigStake(i)), 2), tb.asianMarket)

                            ' if minimum lay odds > triggered lay odds, set lay odds to minimum lay odds

                            If minStkSessLay > getVal(betParams.trigOdds(i)) Then

                                placeBetsArr(i - first).price = minStkSessLay
                                backingOdds = True

                            End If

                        End If

                        ' backingOdds is reset per row, so the description reflects only this
                        ' row's price change.
                        If backingOdds = False Then

                            If betParams.betType(i) = "B" Then

                                betDesc(i - first) = "Backed " & betParams.selecName(i) & "(" & betParams.selec(i).ToString & ") @ odds:" & betParams.trigOdds(i) &
                                        ", stake:" & betParams.trigStake(i) & " (" & betParams.trigBetDescription(i - first) & ")"

                            Else

                               betDesc(i - first) = "Layed " & betParams.selecName(i) & "(" & betParams.selec(i).ToString & ") @ odds:" & betParams.trigOdds(i) &
                                        ", stake:" & betParams.trigStake(i) & " (" & betParams.trigBetDescription(i - first) & ")"

                            End If

                        Else


                            If betParams.betType(i) = "B" Then

                                betDesc(i - first) = "Backed " & betParams.selecName(i) & "(" & betParams.selec(i).ToString & ") @ odds:" & betParams.trigOdds(i) &
                                             ", stake:" & betParams.trigStake(i) & ". Invalid profit ratio. Req odds:" & minStkSessLay & " (" & betParams.trigBetDescription(i - first) & ")"

                            Else

                                betDesc(i - first) = "Layed " & betParams.selecName(i) & "(" & betParams.selec(i).ToString & ") @ odds:" & betParams.trigOdds(i) &
                                            ", stake:" & betParams.trigStake(i) & ". Invalid profit ratio. Req odds:" & minStkSessLay & " (" & betParams.trigBetDescription(i - first) & ")"

                            End If

                        End If

                    End If


                    ' if FOK is populated in Excel the setting will be used.

                    placeBetsArr(i - first).fillOrKill = betParams.trigFillKillAPI(i)

                End If

            Next

            tb.updateActionLabel("Processing ...", Color.White)

            If tb.historicMarket = False Then

                ' this is a live pricing market, no need to wait for datetime change

                betResp = bf.placeBets(placeBetsArr, False, 0, tb.ausMarket, tb, 30000, Nothing, False, False)

            Else

                ' this is historic pricing

                cb = New BetCallBack(Nothing, CInt(Val(tb.inPlayDelay)), False)

                ' sets the ignore flag on the entire callback

                cb.ignoreWaitMinBet = BetOverMinStake And Not BSPIndicator

                exchAPI.bfOrderTestStream.addHistoricBetCallBack(cb)

                ' With async bets and an in-play delay, the stream update is released straight
                ' away rather than waiting for the order callback.
                If My.Settings.excelBetsAsync And Val(tb.inPlayDelay) > 0 Then

                    ' if setting to excel bets async = true, and in play delay > 0, manually update stream here, otherwise main update stream waits
                    ' until order callback processes

                    historicBetsProcessed.Set()

                End If

                If My.Settings.excelBetsAsync = False And Val(tb.inPlayDelay) > 0 Then

                    ' RE-ENTRANT CODE:
                    ' once this is run, because the bet is in the past, the order callback is processed SYNCHRONOUS while we are stream caching
                    ' we must trigger an update of excel data once the stream has been cached (runupdate is triggered AFTER stream update)
                    ' SETTING THIS EVENT HERE tells the update process that we are currently caching excel bets

                    excelUpdateComplete.Set()

                    ' we allow for placement and subsequent callback processing to occur while we wait for the next update to occur

                    betResp = bf.placeBets(placeBetsArr, False, 0, tb.ausMarket, tb, 30000, cb, False, False)

                    ' if no bets were triggered below min-stake, the bet placement is no longer pending

                    If BetOverMinStake = False Then
                        ' When below-minimum bets exist, the pending flag is cleared only after
                        ' the update step.
                        betPlacementPending = False
                    End If

                    ' we can now reset the bet processed made

                    excelUpdateComplete.Reset()

                Else

                    betResp = bf.placeBets(placeBetsArr, False, 0, tb.ausMarket, tb, 30000, cb, False, False)

                End If

                ' if bets were below minimum stake we must release our bet after processing is complete

                If BetOverMinStake And BSPIndicator = False Then
                    exchAPI.bfOrderTestStream.addHistoricBetCallBack(cb)
                    cb.preProcess.resetEvent()
                    cb.minBetProcessed.setEvent()
                End If

            End If

            ' bf.responseTime holds only the last call, so it is added after each call before the
            ' next one. The abort cancel is not added.
            totalResponseTime += bf.responseTime

            If logExcelDiagnosticData Then
                If IsNothing(betResp.betResults) = False Then
                    For j = 0 To betResp.betResults.Length - 1
                        logDiag("Bet result, ref: " & betResp.betResults(j).betId.ToString & ", result code:" & betResp.betResults(j).resultCode.ToString)
                    Next
                Else
                    logDiag("Bet placement error: " & betResp.errorCode.ToString)
                End If
            End If


            'Upd log with transactions
            SyncLock transCounter
                transCounter.updateTransCount(betResp, placeBetsArr, tb, betDesc, bf.responseTime)
            End SyncLock

            If IsNothing(betResp.betResults) = False Then

                ' Only the first result decides between the below-minimum follow-up and the error
                ' branch.
                If betResp.betResults(0).success Then

                    ' loop through bet results, capturing updates for below min bets ONLY.

                    updCount = -1

                    For i = first To last

                        ' Errors while logging an in-progress result are ignored so the loop still
                        ' reaches the below-minimum capture.
                        Try

                            If betResp.betResults(i - first).resultCode = PlaceBetsResultEnum.BET_IN_PROGRESS Then

                                logRequestError(placeBetsArr(i - first), betResp.betResults(i - first))

                            End If
                        Catch
                        End Try

                        ' if below min stake and stake <> 0

                        If betParams.trigStake(i) <> 0 AndAlso betParams.trigBelowMin(i) Then

                            ref = betResp.betResults(i - first).betId
                            updCount += 1

                            ' These four arrays grow together. updCount indexes all of them, and
                            ' updateBetsIdx maps each entry back to its row.
                            ReDim Preserve updateBetsArr(updCount)
                            ReDim Preserve updateReqOdds(updCount)
                            ReDim Preserve updateBetsUpdatedStake(updCount)
                            ReDim Preserve updateBetsIdx(updCount)
                            updateBetsIdx(updCount) = i
                            ' the trigger odds need to be temporarily stored
                            updateReqOdds(updCount) = betParams.trigOdds(i)
                            updateBetsUpdatedStake(updCount) = betParams.trigStake(i)

                            updateBetsArr(updCount) = New UpdateBets()

                            updateBetsArr(updCount).betId = ref
                            If betParams.betType(i) = "B" Then
                                updateBetsArr(updCount).newPrice = 1000
                            Else
                                updateBetsArr(updCount).newPrice = minStkSessLay
                            End If
                            updateBetsArr(updCount).newSize = Math.Round(sessMinStake + getVal(betParams.trigStake(i)), 2)
                            If betParams.betType(i) = "B" Then
                                updateBetsArr(updCount).oldPrice = 1000
                            Else
                                updateBetsArr(updCount).oldPrice = placeBetsArr(i - first).price
                            End If

                            updateBetsArr(updCount).oldSize = sessMinStake
                            ReDim Preserve updateBetDesc(updCount)
                            updateBetDesc(updCount) = "Below minimum stake, update stake from " & sessMinStake.ToString & " to " & updateBetsArr(updCount).newSize.ToString & " (" & betParams.trigBetDescription(i - first) & ")"

                        End If

                    Next

                    If updCount <> -1 Then

                        ' get all the below min-stake bets and cancel the part above the requested stake

                        Dim cancelNeeded As Boolean = False

                        ReDim cancBetsArr(updCount)

                        For i = 0 To updCount

                            cancBetsArr(i) = New CancelBets()
                            cancBetsArr(i).betId = betResp.betResults(updateBetsIdx(i) - first).betId
                            ' Cancelling the difference leaves exactly the requested stake. For
                            ' example, min stake 2.00 and requested 0.50 cancels 1.50, leaving
                            ' 0.50 at the placeholder odds.
                            cancBetsArr(i).cancelAmount = sessMinStake - updateBetsUpdatedStake(i)

                        Next

                        ' All partial cancels go to tb.currentMarketId in one request. Results are
                        ' read in the same order as cancBetsArr.
                        minBetResp = bf.cancelBets(cancBetsArr, tb.currentMarketId, False, 0, tb.ausMarket, 30000)

                        totalResponseTime += bf.responseTime

                        If IsNothing(minBetResp.betResults) = False Then

                            For i = 0 To updCount

                                ' Any result other than REMAINING_CANCELLED, or a missing result
                                ' array, sends every below-minimum bet to the abort path.
                                If minBetResp.betResults(i).resultCode <> CancelBetsResultEnum.REMAINING_CANCELLED Then

                                    cancelNeeded = True

                                End If


                                SyncLock transCounter
                                    transCounter.addTransLog(0, tb, cancBetsArr(i).betId.ToString, "Below minimum stake, cancel bet", minBetResp.betResults(i).resultCode.ToString, bf.responseTime)
                                End SyncLock

                            Next

                        Else

                            cancelNeeded = True

                        End If

                        ' if the partial cancellation succeeded for all bets, update them

                        If minBetResp.errorCode = CancelBetsErrorEnum.OK And cancelNeeded = False Then

                            If BSPIndicator = False Then

                                ' if we can update the below min bets, then go ahead

                                For i = 0 To updCount

                                    updateBetsArr(i).betId = betResp.betResults(updateBetsIdx(i) - first).betId
                                    ' The update only moves the price. The size and old size both
                                    ' equal the remaining requested stake left by the partial
                                    ' cancel. The newPrice, newSize and oldSize values set in the
                                    ' first pass are replaced here. Only the description built
                                    ' there used them.
                                    updateBetsArr(i).newPrice = updateReqOdds(i)
                                    updateBetsArr(i).newSize = Math.Round(getVal(updateBetsUpdatedStake(i)), 2)
                                    updateBetsArr(i).oldSize = Math.Round(getVal(updateBetsUpdatedStake(i)), 2)

                                    SyncLock transCounter
                                        transCounter.addTransLog(0, tb, cancBetsArr(i).betId.ToString, "Below minimum stake, cancel bet", minBetResp.betResults(i).resultCode.ToString, bf.responseTime)
                                    End SyncLock

                                Next


                                ' Set once the update step is reached, even if the update itself
                                ' fails. This stops preProcess being set at the end.
                                betMatchCanc = True

                                If tb.historicMarket = False Then

                                    updateBetsResp = bf.updateBets(updateBetsArr, tb.currentMarketId, False, 0, tb.ausMarket, tb, 30000, Nothing)

                                Else

                                    ' Same re-entrant handling as the placement: the event is set
                                    ' so the update process knows excel bets are being cached.
                                    If My.Settings.excelBetsAsync = False And getVal(tb.inPlayDelay) > 0 Then

                                        excelUpdateComplete.Set()
                                        updateBetsResp = bf.updateBets(updateBetsArr, tb.currentMarketId, False, 0, tb.ausMarket, tb, 30000, cb)

                                        ' the bet update is considered to be pending, as soon as the bets are processed in the update stream this flag is reset

                                        betPlacementPending = False


                                    Else

                                        ' we can process the update while the stream cache is being made.  when cache complete, manual update will process update
                                        updateBetsResp = bf.updateBets(updateBetsArr, tb.currentMarketId, False, 0, tb.ausMarket, tb, 30000, cb)

                                    End If

                                End If

                                totalResponseTime += bf.responseTime

                                For i = 0 To updCount

                                    If betParams.betType(updateBetsIdx(i)) = "B" Then

                                        updateBetDesc(i) = "Backed " & betParams.selecName(updateBetsIdx(i)) & "(" & betParams.selec(updateBetsIdx(i)).ToString & ") @ odds:" & betParams.trigOdds(updateBetsIdx(i)) &
                                                    ", stake:" & betParams.trigStake(updateBetsIdx(i)) & " (" & betParams.trigBetDescription(updateBetsIdx(i) - 1) & ")"

                                    Else

                                        updateBetDesc(i) = "Layed " & betParams.selecName(updateBetsIdx(i)) & "(" & betParams.selec(updateBetsIdx(i)).ToString & ") @ odds:" & betParams.trigOdds(updateBetsIdx(i)) &
                                                    ", stake:" & betParams.trigStake(updateBetsIdx(i)) & " (" & betParams.trigBetDescription(updateBetsIdx(i) - 1) & ")"

                                    End If

                                Next

                                SyncLock transCounter
                                    transCounter.updateTransCount(updateBetsResp, updateBetsArr, tb, updateBetDesc, bf.responseTime)
                                End SyncLock

                            End If

                        Else

                            ' if the cancellation of below min bets is not successful we ABORT the placement and cancel the bets completely

                            For i = 0 To updCount
                                ' Cancelling the full min stake removes whatever remains of each
                                ' placeholder bet, whether or not its partial cancel went through.
                                cancBetsArr(i).cancelAmount = sessMinStake
                            Next

                            minBetResp = bf.cancelBets(cancBetsArr, tb.currentMarketId, False, 0, tb.ausMarket, 30000)

                            For i = 0 To updCount
                                SyncLock transCounter
                                    transCounter.addTransLog(0, tb, cancBetsArr(i).betId.ToString, "Abort below minimum stake, cancel bet", minBetResp.betResults(i).resultCode.ToString, bf.responseTime)
                                End SyncLock
                            Next

                            For i = first To last

                                ' Every below-minimum row in the batch is marked, not just those
                                ' whose cancel failed.
                                If betParams.trigBelowMin(i) Then

                                    betParams.multiErrorMsg(i) = "STAKE_TOO_SMALL"

                                End If

                            Next

                        End If

                    End If

                Else
                    For i = first To last
                        ' An OK row result in a failed placement means the failure was
                        ' batch-level, so the batch error code is shown instead.
                        If betResp.betResults(i - first).resultCode = PlaceBetsResultEnum.OK Then
                            betParams.multiErrorMsg(i) = betResp.errorCode.ToString
                        Else
                            betParams.multiErrorMsg(i) = betResp.betResults(i - first).resultCode.ToString
                        End If
                    Next
                    errDetail = True
                End If
            Else
                ' With no per-bet results, every row gets the batch error code.
                For i = first To last
                    betParams.multiErrorMsg(i) = betResp.errorCode.ToString
                Next
                errDetail = True
            End If


            ' if no bet placement errors, capture the refs of the bets

            If errDetail = False Then

                updCount = -1

                ' pick up the new bet details and the below min-stake update details

                For i = first To last

                    ' allows for cancels (stake = 0) to pass through

                    If betParams.trigStake(i) <> 0 Then

                        ' bets that were not below min stake take their reference from the placement,
                        ' below min stake bets take their reference from the update

                        If betParams.trigBelowMin(i) = False Or BSPIndicator Then

                            ' if placebets is successful operate on it, otherwise handle the error

                            If betResp.betResults(i - first).success Then

                                ' The reference is persisted and the auto bet created before
                                ' matched details are copied.
                                betParams.newRefs(i) = betResp.betResults(i - first).betId

                                ExcelPersistBet.addNew(New ExcelPersistBet(betParams.newRefs(i), betParams.trigStake(i)))

                                createAutoBet(betParams, i)

                                betParams.matchedStakes(i) = betResp.betResults(i - first).sizeMatched
                                betParams.matchedPrices(i) = betResp.betResults(i - first).averagePriceMatched

                            Else

                                If betResp.betResults(i - first).resultCode = PlaceBetsResultEnum.OK Then
                                    betParams.newRefs(i) = betResp.errorCode.ToString
                                Else
                                    betParams.newRefs(i) = betResp.betResults(i - first).resultCode.ToString
                                End If


                                betParams.multiErrorMsg(i) = betParams.newRefs(i)

                                betParams.matchedStakes(i) = Nothing
                                betParams.matchedPrices(i) = Nothing

                                errDetail = True

                            End If

                        Else

                            ' this part of the code sets the BELOW MINIMUM STAKE bets to the correct new bet reference

                            updCount += 1

                            ' There is no update response on the abort path or in a BSP batch, so
                            ' those rows get no reference here.
                            If IsNothing(updateBetsResp) = False Then

                                If updateBetsResp.errorCode = UpdateBetsErrorEnum.OK Then

                                    ' BET_TAKEN_OR_LAPSED is handled like success because the bet
                                    ' still has a reference to record.
                                    If updateBetsResp.betResults(updCount).success = True Or updateBetsResp.betResults(updCount).resultCode = UpdateBetsResultEnum.BET_TAKEN_OR_LAPSED Then

                                        ' A non-zero newBetId means the update produced a new bet.
                                        ' A null newBetId compares as Nothing, which If treats as
                                        ' False, so it also falls back to the original betId.
                                        If updateBetsResp.betResults(updCount).newBetId <> 0 Then
                                            betParams.newRefs(i) = updateBetsResp.betResults(updCount).newBetId.Value
                                        Else
                                            betParams.newRefs(i) = updateBetsResp.betResults(updCount).betId
                                        End If


                                        ExcelPersistBet.addNew(New ExcelPersistBet(betParams.newRefs(i), betParams.trigStake(i)))

                                        createAutoBet(betParams, i)

                                        ' update bet DOES NOT return the matched stake and average price of the bet
                                        ' we are forced to go to the bet and check these details

                                        Try

                                            Dim getBetResult As New GetBetResp

                                            ' The persisted record and auto bet already hold the
                                            ' real reference. Only newRefs becomes "PENDING" if
                                            ' this lookup throws.
                                            getBetResult = bf.getBet(CLng(betParams.newRefs(i)), tb.ausMarket, False, 30000, False)
                                            ' instance where the bet is no longer available

                                            If getBetResult.errorCode = GetExchBetErrorEnum.OK Then

                                                betParams.matchedStakes(i) = getBetResult.bet.matchedSize
                                                betParams.matchedPrices(i) = getBetResult.bet.avgPrice

                                            End If

                                        Catch ex As Exception

                                            ' in the event that the bet details are not obtainable right after an update, flag that the bet is still pending

                                            betParams.newRefs(i) = "PENDING"

                                        End Try

                                    Else

                                        If updateBetsResp.betResults(updCount).resultCode = UpdateBetsResultEnum.OK Then
                                            betParams.newRefs(i) = updateBetsResp.errorCode.ToString
                                        Else
                                            betParams.newRefs(i) = updateBetsResp.betResults(updCount).resultCode.ToString
                                        End If

                                        ' A message set earlier, such as STAKE_TOO_SMALL from the
                                        ' abort path, is kept.
                                        If betParams.multiErrorMsg(i) = "" Then
                                            betParams.multiErrorMsg(i) = betParams.newRefs(i)
                                        End If

                                        errDetail = True

                                    End If

                                Else

                                    betParams.newRefs(i) = updateBetsResp.errorCode.ToString

                                    If betParams.multiErrorMsg(i) = "" Then
                                        betParams.multiErrorMsg(i) = betParams.newRefs(i)
                                    End If

                                    errDetail = True

                                End If

                            End If

                        End If

                    End If

                Next

            End If

            If errDetail Then

                tb.updateActionLabel("Error placing bets: " & betParams.multiErrorMsg(1), Color.Red)

            Else

                tb.updateActionLabel("Placed excel triggered bet(s) (response time: " & totalResponseTime & " ms)", Color.White)

            End If

        Catch ex As Exception
            ' All exceptions are logged and swallowed. The callback events below sit outside the
            ' Try, so they are still set after a failure and waiting callbacks are released.
            logDiagnostic(tb, "Excel bet placement error:" & ex.ToString, Nothing)
        End Try

        ' these flags indicate the bets have been processed and that any dependent processes such as callbacks can continue

        If Not IsNothing(cb) Then cb.processed.setEvent()

        ' Set only when below-minimum bets existed and the update step never ran, which covers
        ' aborted cancels and BSP batches.
        If Not IsNothing(cb) And BetOverMinStake And Not betMatchCanc Then cb.preProcess.setEvent()
    End Sub


    ''' <summary>
    ''' Asks the refresh object to refresh and wait, then reloads data. Nothing happens when there
    ''' is no refresh object, and errors are swallowed.
    ''' </summary>
    Private Sub refreshBets()

        Try
            If IsNothing(tb.refreshBetsObj) = False Then

                tb.excelActivityLogAdd("Bets refresh begin")
                tb.refreshBetsObj.requestRefreshWait("", "")
                getData()
                tb.excelActivityLogAdd("Bets refresh end")

            End If

        Catch ex As Exception

        End Try

    End Sub


    ''' <summary>
    ''' With async excel bets the update runs on a background thread, which does not keep the
    ''' process alive. Otherwise it runs on the caller's thread. Only thread creation and start
    ''' errors are caught here in async mode.
    ''' </summary>
    Private Sub updateBets(ByVal updateBetParams As ExcelUpdateBetParams)

        Try

            If My.Settings.excelBetsAsync Then

                Dim updateBetsExcel As New Thread(AddressOf updateBetsThread)

                ' Background threads are stopped when the application exits rather than holding it
                ' open.
                updateBetsExcel.IsBackground = True
                updateBetsExcel.Start(updateBetParams)

            Else

                updateBetsThread(updateBetParams)

            End If

        Catch ex As Exception

        End Try

    End Sub




End Class
