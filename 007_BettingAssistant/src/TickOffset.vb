''' <summary>
''' Follows one placed bet (betRef) and, as its stake gets matched, places an opposite-side offset
''' bet a set number of ticks away or at fixed odds. It can also watch prices and fire a stop-loss
''' bet when the market moves against the position. Bet refreshes flow through betsUpdated to
''' betsUpdatedMainThread on the main form's thread, which reads matched and unmatched stakes,
''' honours an offset delay timer and calls processTickOffset; price refreshes go to pricesUpdated,
''' which may call fireStopLoss. Placed bets come back through betPlaced into offsetBetIds and
''' pendingOffsetBetIds, which processStopLoss sums to size the stop-loss stake. Most handlers only
''' set the processed flag, and the real teardown happens once, on the next betsUpdatedMainThread
''' pass, while the stopwatch is still running.
''' </summary>
Public Class TickOffset
    ''' <summary>
    ''' Started at construction. Its elapsed time gives a new bet one second to appear in the bets
    ''' table, and whether it is still running shows that teardown has not yet happened.
    ''' </summary>
    Private sw As New Stopwatch
    ''' <summary>
    ''' betType is "B" or "L" for the tracked bet. processTickOffset sets offsetBetType to the
    ''' opposite side, and the stop-loss bet also uses that side.
    ''' </summary>
    Private betType, offsetBetType As String
    ''' <summary>
    ''' offset is the tick distance between the matched odds and the offset bet's odds, read as a
    ''' percentage when asPerc is set. offsetIfLosePerc weights the level-profit stake adjustment in
    ''' processTickOffset.
    ''' </summary>
    Private offset, offsetIfWinPerc, offsetIfLosePerc As Integer
    ''' <summary>
    ''' Seconds to wait after the first match before offsetting; zero means no delay.
    ''' </summary>
    Private offsetDelay As Decimal
    ''' <summary>
    ''' True from the first match until the delay has passed. While it is set, processTickOffset is
    ''' held back and every betsUpdatedMainThread pass rechecks the elapsed time.
    ''' </summary>
    Private offsetDelayStarted As Boolean
    ''' <summary>
    ''' fillPerc is the configured matched percentage used to cancel the original's remainder and,
    ''' with wait-full-match, to start offsetting. stopLoss is the stop distance in ticks; zero
    ''' means no tick stop.
    ''' </summary>
    Private fillPerc, stopLoss As Integer
    Private levelLoss, slidingStopLoss, stopLossTicksAsPerc As Boolean
    ''' <summary>
    ''' Odds the stop-loss bet goes in at, one tick beyond the price that triggered it.
    ''' </summary>
    Private stopLossPlaceOdds As Decimal
    Private chaseStopLoss As Boolean
    ''' <summary>
    ''' Seconds; passed to FillOrUpdate in milliseconds when a level-loss stop is chased.
    ''' </summary>
    Private chaseStopLossDelay As Decimal
    Private asPerc, levelProfit As Boolean
    ''' <summary>
    ''' Passed as the in-play bet type, but only while the market is not yet in play.
    ''' </summary>
    Private keepInPlay As Byte
    Private allowInPlay, allowStopLossInPlay As Boolean
    ''' <summary>
    ''' placedStake and placedOdds record how much of the original's matched stake has already been
    ''' offset, and at what average odds, so each pass offsets only the newly matched difference. A
    ''' non-zero fixedOdds replaces the tick offset.
    ''' </summary>
    Private placedStake, placedOdds, fixedOdds, fixedStopLossOdds As Decimal
    ''' <summary>
    ''' processed_ is the end-of-life flag set by the handlers. tickOffsetProcessed is set once the
    ''' original is fully matched and offset, after which a stop-loss cancel can end the instance.
    ''' </summary>
    Private processed_, tickOffsetProcessed As Boolean
    ''' <summary>
    ''' Reference odds the stop distance is measured from. It is the first matched average, and a
    ''' sliding stop moves it with the market.
    ''' </summary>
    Private stopLossOdds As Decimal
    ''' <summary>
    ''' Both may start at zero. getMatchedAndUnmatched fills them from the bets table or the API,
    ''' and marketId then decides which of those two sources is used.
    ''' </summary>
    Private selecId, marketId As Integer
    Private handicap As Double
    Private selecName As String
    ''' <summary>
    ''' The tab whose bets table, prices and market state this instance reads; it is also the source
    ''' of several events.
    ''' </summary>
    Private tb As betfairTabPage
    Private betRef As Long
    ''' <summary>
    ''' Every offset and stop-loss bet id placed for this bet, as reported back through betPlaced or
    ''' testBet.
    ''' </summary>
    Private offsetBetIds As New ArrayList
    ''' <summary>
    ''' Ids that have been placed but are not yet seen in the bets table. While any remain,
    ''' stop-loss monitoring and stop-loss sizing are held back.
    ''' </summary>
    Private pendingOffsetBetIds As New ArrayList
    ''' <summary>
    ''' Matched offset ids keyed by their string form. Each processStopLoss pass rebuilds it, and it
    ''' is handed to FillOrUpdate.
    ''' </summary>
    Private matchedOffsetBetIds As New Hashtable
    Private offsetFullyMatched As Boolean
    Private stopLossTriggered, stopLossIsCancelled As Boolean
    ''' <summary>
    ''' Placements still waiting for their callback. It changes through Interlocked because
    ''' callbacks and placement threads run off the main thread.
    ''' </summary>
    Private pendingBets As Integer
    ''' <summary>
    ''' Public switch read by pricesUpdated; the constructor turns it on.
    ''' </summary>
    Public enableStopLoss As Boolean
    Private rnd As New Random
    ''' <summary>
    ''' Odds at which each ladder marker was last drawn, zero when none is shown, so the old marker
    ''' can be removed before a new one is raised.
    ''' </summary>
    Private lastLadderIndicatorOdds, lastLadderStopLossIndicatorOdds As Decimal
    ''' <summary>
    ''' Latest stakes and odds of the original bet. betsUpdatedMainThread refreshes them just before
    ''' processTickOffset and processStopLoss read them.
    ''' </summary>
    Private unmatchedStake, unmatchedOdds, matchedStake, matchedOdds As Decimal
    ''' <summary>
    ''' Set once the bet shows any stake. A persistence change or an API failure clears it, which
    ''' forces the next pass to re-read stakes.
    ''' </summary>
    Private betFound As Boolean = False
    Private dontWaitMatch As Boolean
    ''' <summary>
    ''' Set between updateBetBegin and updateBetEnd for this bet or one of its offsets. It blocks
    ''' offset and stop-loss processing while a bet is being replaced.
    ''' </summary>
    Private updateInProgress As Boolean
    ''' <summary>
    ''' Both events are raised with a stake to draw a ladder marker at the given odds, and with
    ''' stake zero to remove the marker at those odds.
    ''' </summary>
    Public Shared Event tickOffsetIndicatorUpdated(ByVal selecId As Integer, ByVal marketId As Integer, ByVal odds As Decimal, ByVal stake As Decimal, ByVal betType As String)
    Public Shared Event stopLossIndicatorUpdated(ByVal selecId As Integer, ByVal marketId As Integer, ByVal odds As Decimal, ByVal stake As Decimal, ByVal betType As String)
    ''' <summary>
    ''' The default Date (year 1) means no match has been seen yet. Otherwise it holds the time of
    ''' the first match, on the live clock or on the historic replay clock.
    ''' </summary>
    Private betMatchedTime As Date
    Private currentProfit, currentLiab As Decimal
    Private ausMarket As Boolean
    ''' <summary>
    ''' Runs betsUpdatedMainThread after the offset delay. For live markets it fires once; in
    ''' historic replay it repeats every 5 ms until disposed.
    ''' </summary>
    Private offsetDelayTimer As Threading.Timer
    ''' <summary>
    ''' Set by cancelBetByRefCallBack. During historic replay, fireStopLoss polls it to wait for
    ''' each cancel.
    ''' </summary>
    Private cancelReqComplete As Boolean
    Private pendingBetCallBack As Boolean
    ''' <summary>
    ''' Shared by all instances. When it is off, pricesUpdated never triggers a stop, and testBet
    ''' adds its fake bet without matched stake.
    ''' </summary>
    Public Shared enableTestStopLoss As Boolean = True

    ''' <summary>
    ''' Delegate types for marshalling calls onto the main form's or the tab's thread through Invoke
    ''' with an argument array.
    ''' </summary>
    Private Delegate Sub processTickOffsetDeleg()
    Private Delegate Sub setStopLossButtonActiveDeleg(ByVal active As Boolean)
    Private Delegate Sub updateBeginDeleg(ByVal oldRef As Long)
    Private Delegate Sub updateBetEndDeleg(ByVal oldRef As Long, ByVal newRef As Long, ByVal newRefselecName As String, ByVal stakeIncreased As Boolean, ByVal persistenceChanged As Boolean)
    Private Delegate Sub updateLadderIndicatorDeleg(ByVal clearIndicator As Boolean)

    ''' <summary>
    ''' Plain wrapper over processed_. Setting it tears nothing down by itself;
    ''' betsUpdatedMainThread does that on its next pass.
    ''' </summary>
    Private Property processed As Boolean
        Set(value As Boolean)
            processed_ = value
        End Set
        Get
            Return processed_
        End Get
    End Property

    ''' <summary>
    ''' tb.stopLossCount is shared by every instance on the tab. Only the step up to one enables the
    ''' tab's stop-loss button, and decStopLossCount disables it on the step down to zero.
    ''' </summary>
    Private Sub incStopLossCount()
        Threading.Interlocked.Increment(tb.stopLossCount)
        If tb.stopLossCount = 1 Then setStopLossButtonActive(True)
    End Sub

    Private Sub decStopLossCount()
        Threading.Interlocked.Decrement(tb.stopLossCount)
        If tb.stopLossCount = 0 Then setStopLossButtonActive(False)
    End Sub

    ''' <summary>
    ''' Copies every setting into fields. Stop-loss handlers and the stop-loss count are set up only
    ''' when stopLoss or fixedStopLossOdds is non-zero, and teardown repeats the same test so the
    ''' count stays balanced.
    ''' </summary>
    Public Sub New(ByVal ref As Long, ByVal selecId_ As Integer, ByVal selecName_ As String, ByVal betType_ As String, ByVal offset_ As Integer, _
                   ByVal offsetIfWinPerc_ As Integer, ByVal offsetIfLosePerc_ As Integer, ByVal offsetDelay_ As Decimal, ByVal fillPerc_ As Integer, ByVal asPerc_ As Boolean, ByVal keepInPlay_ As Byte, ByVal allowInPlay_ As Boolean, ByVal allowStopLossInPlay_ As Boolean, ByVal fixedOdds_ As Decimal, ByVal levelProfit_ As Boolean, _
                   ByVal stopLoss_ As Integer, ByVal levelLoss_ As Boolean, ByVal slidingStopLoss_ As Boolean, ByVal stopLossTicksAsPerc_ As Boolean, ByVal fixedStopLossOdds_ As Decimal, ByVal chaseStopLoss_ As Boolean, ByVal chaseStopLossDelay_ As Decimal, ByVal tb_ As betfairTabPage, Optional ByVal dontWaitMatch_ As Boolean = False)

        Try
            logD(String.Format("Tick offset for ref:{0} created.", ref))
            ' Starts the clock that gives a newly placed bet one second to show up in the bets
            ' table.
            sw.Reset()
            sw.Start()
            betRef = ref
            betType = betType_
            selecId = selecId_
            selecName = selecName_
            tb = tb_

            offset = offset_
            offsetIfWinPerc = offsetIfWinPerc_
            offsetIfLosePerc = offsetIfLosePerc_
            offsetDelay = offsetDelay_
            fillPerc = fillPerc_
            stopLoss = stopLoss_
            enableStopLoss = True
            levelLoss = levelLoss_
            slidingStopLoss = slidingStopLoss_
            stopLossTicksAsPerc = stopLossTicksAsPerc_
            fixedStopLossOdds = fixedStopLossOdds_
            chaseStopLoss = chaseStopLoss_
            chaseStopLossDelay = chaseStopLossDelay_
            asPerc = asPerc_
            levelProfit = levelProfit_
            keepInPlay = keepInPlay_
            allowInPlay = allowInPlay_
            allowStopLossInPlay = allowStopLossInPlay_
            fixedOdds = fixedOdds_
            ' Copied once; later API calls use this stored value, not the tab's current one.
            ausMarket = tb.ausMarket
            dontWaitMatch = dontWaitMatch_

            ' Every handler added here is removed in betsUpdatedMainThread's teardown. The shared
            ' events would otherwise keep calling this instance.
            AddHandler tb.betsUpdated, AddressOf betsUpdated
            AddHandler myLadderGrid.tickOffsetChanged, AddressOf tickOffsetChanged
            AddHandler myLadderGrid.stopLossChanged, AddressOf stopLossChanged
            ' Stop-loss cancellation matters only when some stop is configured, either by ticks or
            ' by fixed odds.
            If Not stopLoss = 0 Or Not fixedStopLossOdds = 0 Then
                AddHandler tb.stopLossCancelled, AddressOf stopLossCancelled
            End If
            AddHandler tb.marketLoaded, AddressOf marketLoaded
            AddHandler PlaceBets.updateBetBegin, AddressOf updateBetBegin
            AddHandler PlaceBets.updateBetEnd, AddressOf updateBetEnd
            AddHandler Excel.updateBetBegin, AddressOf updateBetBegin
            AddHandler Excel.updateBetEnd, AddressOf updateBetEnd
            AddHandler MainForm.historicTimeLineStopped, AddressOf historicTimeLineStopped
            AddHandler PlaceBets.betCancelled, AddressOf betCancelled
            AddHandler Excel.betCancelled, AddressOf excelBetCancelled
            AddHandler FillOrKill.betFillOrKilled, AddressOf betFillOrKilled
            AddHandler ManualStopLoss.manualStopLossFired, AddressOf manualStopLossFired
            AddHandler LadderPanel.newLadderCreated, AddressOf newLadderCreated
            AddHandler LadderPanel.ladderSelectionChanged, AddressOf ladderSelectionChanged

            ' The price feed drives stop checks, so only instances with a stop configured listen
            ' to it and count towards the tab's stop-loss button.
            If Not stopLoss = 0 Or Not fixedStopLossOdds = 0 Then
                AddHandler tb.pricesDisplayUpdated, AddressOf pricesUpdated
                incStopLossCount()
            End If

            'Process initial tick offset setup by calling betsUpdated procedure in main thread
            MainForm.Invoke(New MethodInvoker(Sub()
                                                  ' Runs the first check with betsChanged True. For a
                                                  ' live market betsUpdated starts a worker that
                                                  ' invokes back to the main form; in historic replay
                                                  ' the check runs at once.
                                                  betsUpdated(tb, True)
                                              End Sub))
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' In historic replay, messages are prefixed with the replay clock's time as HH:mm:ss instead
    ''' of wall time.
    ''' </summary>
    Private Sub logD(ByVal msg As String)

        If Not IsNothing(tb) Then
            If tb.historicMarket Then
                logDiagnostic(tb, Format(MainForm.HistoricTimeLine.currentTime, "HH:mm:ss") & ": " & msg, Nothing)
            Else
                logDiagnostic(tb, msg, Nothing)
            End If
        Else
            logDiagnostic(Nothing, msg, Nothing)
        End If

    End Sub

    ''' <summary>
    ''' Raised by PlaceBets or Excel on their own threads. The work is marshalled so that
    ''' updateInProgress is only changed on the main form's thread.
    ''' </summary>
    Private Sub updateBetBegin(ByVal oldRef As Long)

        Try
            Dim dlg As New updateBeginDeleg(AddressOf updateBetBeginMainThread)
            Dim args(0) As Object
            args(0) = oldRef
            MainForm.Invoke(dlg, args)
        Catch ex As Exception

        End Try

    End Sub

    Private Sub updateBetBeginMainThread(ByVal oldRef As Long)

        ' An edit to the original bet, or to any of its offset bets, blocks processing until
        ' updateBetEnd.
        If oldRef = betRef Then updateInProgress = True

        For i = 0 To offsetBetIds.Count - 1
            If offsetBetIds(i) = oldRef Then
                updateInProgress = True
                Exit For
            End If
        Next

    End Sub

    Private Sub updateBetEnd(ByVal oldRef As Long, ByVal newRef As Long, ByVal newRefselecName As String, ByVal stakeIncreased As Boolean, ByVal persistenceChanged As Boolean)

        Try
            Dim dlg As New updateBetEndDeleg(AddressOf updateBetEndMainThread)
            Dim args(4) As Object
            args(0) = oldRef
            args(1) = newRef
            args(2) = newRefselecName
            args(3) = stakeIncreased
            args(4) = persistenceChanged
            MainForm.Invoke(dlg, args)
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' A non-zero newRef means the edit replaced the bet with a new id; zero means the bet was
    ''' changed in place.
    ''' </summary>
    Private Sub updateBetEndMainThread(ByVal oldRef As Long, ByVal newRef As Long, ByVal newRefselecName As String, ByVal stakeIncreased As Boolean, ByVal persistenceChanged As Boolean)

        Dim matchedStake, matchedOdds, unmatchedStake, unmatchedOdds As Decimal

        If oldRef = betRef Then
            If newRef Then
                updateInProgress = False
                ' The new instance tracks the replacement bet, with selecId 0 (resolved later from
                ' the bets table) and both percentage settings reset to 100. Nothing stores the
                ' instance; its event subscriptions keep it reachable.
                Dim newTb As New TickOffset(newRef, 0, newRefselecName, betType, offset, 100, 100, offsetDelay, fillPerc, asPerc, keepInPlay, allowInPlay, allowStopLossInPlay, fixedOdds, levelProfit, stopLoss, levelLoss, slidingStopLoss, stopLossTicksAsPerc, fixedStopLossOdds, chaseStopLoss, chaseStopLossDelay, tb)
                updateLadderIndicator(False)
                logD("New tick offset ref:" & newRef.ToString & " created after bet ref:" & betRef.ToString & " updated.")
            Else
                ' Clearing betFound makes the next betsUpdatedMainThread pass fetch the stakes
                ' again.
                If persistenceChanged Then
                    betFound = False
                    logD("Tick offset bet ref:" & oldRef.ToString & " persistence changed")
                End If
                updateInProgress = False
            End If
            Exit Sub
        End If

        ' When an offset bet is replaced and none of it matched, the new id takes the old slot.
        ' When part matched or the stake grew, the old id stays, so its matched part still counts
        ' in processStopLoss, and the new id is appended.
        If newRef Then
            For i = 0 To offsetBetIds.Count - 1
                If offsetBetIds(i) = oldRef Then
                    updateInProgress = False
                    If Not stakeIncreased Then
                        ' With checkAPI True, the API is asked if the bets table belongs to
                        ' another market.
                        getMatchedAndUnmatched(oldRef, matchedStake, matchedOdds, unmatchedStake, unmatchedOdds, True)
                        If matchedStake = 0 Then
                            logD("Tick offset bet ref:" & oldRef.ToString & " updated to:" & newRef.ToString)
                            offsetBetIds(i) = newRef
                        Else
                            logD("New tick offset bet added due to partially matched offset bet update. Old ref:" & oldRef.ToString & ", new ref:" & newRef.ToString)
                            offsetBetIds.Add(newRef)
                        End If
                    Else
                        logD("New tick offset bet added due to stake increase. Old ref:" & oldRef.ToString & ", new ref:" & newRef.ToString)
                        offsetBetIds.Add(newRef)
                    End If
                    Exit For
                End If
            Next
        Else
            If persistenceChanged Then
                betFound = False
                logD("Tick offset bet ref:" & oldRef.ToString & " persistence changed")
            End If
            updateInProgress = False
        End If

    End Sub

    ''' <summary>
    ''' Only historic instances end when the replay stops; live ones ignore this event.
    ''' </summary>
    Private Sub historicTimeLineStopped()

        If tb.historicMarket Then
            processed = True
            logD("Tick offset/stop loss cancelled for ref:" & betRef.ToString & " due to bet historic time line being stopped.")
        End If

    End Sub

    ''' <summary>
    ''' This and the next three cancellation handlers only flag the instance. Handler removal and
    ''' marker clearing happen on the next betsUpdatedMainThread pass.
    ''' </summary>
    Private Sub betCancelled(ByVal id As Long)

        If id = betRef Then
            processed = True
            logD("Tick offset/stop loss cancelled for ref:" & betRef.ToString & " due to bet cancellation.")
        End If

    End Sub

    Private Sub excelBetCancelled(ByVal id As Long)

        If id = betRef Then
            processed = True
            logD("Tick offset/stop loss cancelled for ref:" & betRef.ToString & " due to bet cancellation by Excel trigger.")
        End If

    End Sub

    Private Sub betFillOrKilled(ByVal id As Long)

        If id = betRef Then
            processed = True
            logD("Tick offset/stop loss cancelled for ref:" & betRef.ToString & " due to fill or kill.")
        End If

    End Sub

    ''' <summary>
    ''' Both the selection and the market must match, with the market id compared as text against
    ''' the tab's current market id.
    ''' </summary>
    Private Sub manualStopLossFired(ByVal selecId_ As Integer, ByVal marketId As Integer)

        If selecId_ = selecId And marketId.ToString = tb.currentMarketId Then
            processed = True
            logD("Tick offset/stop loss cancelled for ref:" & betRef.ToString & " due to manual stop loss firing.")
        End If

    End Sub

    ''' <summary>
    ''' tb.Invoke runs the button update on the tab's own thread and blocks the caller until it is
    ''' done.
    ''' </summary>
    Private Sub setStopLossButtonActive(ByVal active As Boolean)

        Dim dlg As New setStopLossButtonActiveDeleg(AddressOf tb.setStopLossButtonActive)
        Dim args(0) As Object
        args(0) = active
        tb.Invoke(dlg, args)

    End Sub

    ''' <summary>
    ''' Loading a new market ends the instance, unless a stop has already fired. In that case its
    ''' cancels and stop-loss bet can still complete.
    ''' </summary>
    Private Sub marketLoaded()

        If Not stopLossTriggered Then
            logD("Tick offset/stop loss cancelled for ref:" & betRef.ToString & " due to new market loading.")
            processed = True
        End If

    End Sub

    ''' <summary>
    ''' Zeroing the remembered marker odds makes updateLadderIndicator draw fresh markers on the
    ''' newly selected ladder, without raising removals for the old odds.
    ''' </summary>
    Private Sub ladderSelectionChanged()

        lastLadderIndicatorOdds = 0
        lastLadderStopLossIndicatorOdds = 0
        updateLadderIndicator(False)

    End Sub

    ''' <summary>
    ''' Both helpers read the tab's best prices for this selection. pricesUpdated treats a price of
    ''' zero as no price.
    ''' </summary>
    Private Function getBestBackPrice() As Decimal

        Dim backPrice, layPrice As Decimal

        tb.getBestOddsBySelecId(selecId, backPrice, layPrice)

        Return backPrice

    End Function

    Private Function getBestLayPrice() As Decimal

        Dim backPrice, layPrice As Decimal

        tb.getBestOddsBySelecId(selecId, backPrice, layPrice)

        Return layPrice

    End Function

    ''' <summary>
    ''' Fills the ByRef stakes and odds for a bet id from the bets table rows keyed (ref, "U") for
    ''' unmatched and (ref, "F") for matched. It also backfills selecId, selecName, handicap and
    ''' marketId from those rows or from the API.
    ''' </summary>
    Private Sub getMatchedAndUnmatched(ByVal ref As Long, ByRef mStake As Decimal, ByRef mOdds As Decimal, ByRef uStake As Decimal, ByRef uOdds As Decimal, Optional ByVal checkAPI As Boolean = True)

        Dim key(1) As Object
        ' The table is used only when its last refresh was for this bet's market, or before
        ' marketId is known. Otherwise the API is asked if checkAPI allows; with checkAPI False,
        ' the ByRef values stay as passed.
        If tb.lastBetsRefreshMarketId = marketId Or marketId = 0 Then
            key(0) = ref
            key(1) = "U"
            Dim tabPageRow As DataRow = tb.BetsManData.Rows.Find(key)
            ' A missing row yields zero stake and odds. Callers read that as cancelled, or as not
            ' yet visible.
            uStake = 0
            uOdds = 0
            If Not IsNothing(tabPageRow) Then
                uStake = getVal(tabPageRow.Item("Stake").ToString)
                uOdds = getVal(tabPageRow.Item("Odds").ToString)
                If selecId = 0 Then selecId = getVal(tabPageRow.Item("SelectionId").ToString)
                If selecName = "" Then selecName = tabPageRow.Item("Selection").ToString
                handicap = getVal(tabPageRow.Item("SubMarket").ToString)
                marketId = getVal(tabPageRow.Item("MarketId").ToString)
            End If
            key(1) = "F"
            tabPageRow = tb.BetsManData.Rows.Find(key)
            mStake = 0
            mOdds = 0
            If Not IsNothing(tabPageRow) Then
                mStake = getVal(tabPageRow.Item("Stake").ToString)
                mOdds = getVal(tabPageRow.Item("Odds").ToString)
                If selecId = 0 Then selecId = getVal(tabPageRow.Item("SelectionId").ToString)
                If selecName = "" Then selecName = tabPageRow.Item("Selection").ToString
                handicap = getVal(tabPageRow.Item("SubMarket").ToString)
                marketId = getVal(tabPageRow.Item("MarketId").ToString)
            End If
        ElseIf checkAPI Then
            Dim APIThread As New BetfairAPI(False)
            Dim resp As GetBetResp
            Try
                ' Blocking call with a 30000 ms timeout. When reached from betsUpdatedMainThread,
                ' it runs on the main form's thread.
                resp = APIThread.getBet(ref, ausMarket, False, 30000, True)
                If Not IsNothing(resp.bet) Then
                    ' Stakes are filled only for these statuses. For any other status the ByRef
                    ' values stay as the caller passed them; an API error also clears betFound for
                    ' the tracked bet, so its zero stakes are not read as a cancellation.
                    If resp.bet.betStatus = BetStatusEnum.M Or resp.bet.betStatus = BetStatusEnum.U Or resp.bet.betStatus = BetStatusEnum.MU Then
                        uStake = resp.bet.remainingSize
                        uOdds = resp.bet.price
                        mStake = resp.bet.matchedSize
                        mOdds = resp.bet.avgPrice
                    End If
                    selecId = resp.bet.selectionId
                    handicap = resp.bet.handicap
                    marketId = resp.bet.marketId
                End If
            Catch ex As Exception
                If ref = betRef Then betFound = False
            End Try
        End If

    End Sub

    ''' <summary>
    ''' Removes ids from the front of pendingOffsetBetIds while each shows any stake in the bets
    ''' table, stopping at the first one not yet visible; only the local table is consulted.
    ''' Example: with 11 and 12 pending and only 11 listed, 11 is removed and 12 is logged as not
    ''' found and kept.
    ''' </summary>
    Private Sub checkPendingOffsetBets()

        Dim unmatchedStake, unmatchedOdds As Decimal
        Dim matchedStake, matchedOdds As Decimal
        ' This local shadows the field of the same name, so the field is not changed here.
        Dim betFound As Boolean

        Do
            getMatchedAndUnmatched(pendingOffsetBetIds(0), matchedStake, matchedOdds, unmatchedStake, unmatchedOdds, False)
            If unmatchedStake <> 0 Or matchedStake <> 0 Then
                betFound = True
                pendingOffsetBetIds.RemoveAt(0)
            Else
                betFound = False
            End If
        Loop Until pendingOffsetBetIds.Count = 0 Or Not betFound

        If Not betFound Then
            logD(String.Format("***tick offset bet ref:{0} not found***", pendingOffsetBetIds(0)))
        End If

    End Sub

    ''' <summary>
    ''' Live markets hop to a background thread that then invokes the main form, so the event's
    ''' raiser is not blocked. Historic replay runs the check inline on the calling thread.
    ''' </summary>
    Private Sub betsUpdated(ByVal tb As betfairTabPage, ByVal betsChanged As Boolean)

        Try
            If Not tb.historicMarket Then
                Dim t As New Threading.Thread(AddressOf betsUpdatedThread)
                t.IsBackground = True
                t.Start(betsChanged)
            Else
                betsUpdatedMainThread(betsChanged)
            End If
        Catch ex As Exception

        End Try

    End Sub

    Private Sub betsUpdatedThread(ByVal betsChanged As Boolean)

        Try
            MainForm.Invoke(New MethodInvoker(Sub()
                                                  betsUpdatedMainThread(betsChanged)
                                              End Sub))
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Timer callbacks run on a pool thread, so the check is marshalled onto the main form like
    ''' other updates.
    ''' </summary>
    Private Sub offsetDelayTimerCallBack(ByVal state As Object)

        MainForm.Invoke(New MethodInvoker(Sub()
                                              betsUpdatedMainThread(True)
                                          End Sub))

    End Sub

    ''' <summary>
    ''' Core pass. Work happens only while the instance is not processed and something calls for a
    ''' re-read: bets changed, the bet is not found yet, the pending offsets have just all appeared,
    ''' a delay is running, or a stop has fired. Once processed, the first later pass tears
    ''' everything down.
    ''' </summary>
    Private Sub betsUpdatedMainThread(ByVal betsChanged As Boolean)

        Try
            Dim delayCheck As TimeSpan
            Dim timeElapsed As Integer
            Dim delayInc As Long

            Dim pendingBetChecked As Boolean = False
            ' Pending offset ids that all become visible force a pass, because processStopLoss
            ' waits for that to happen.
            If pendingOffsetBetIds.Count > 0 Then
                checkPendingOffsetBets()
                If pendingOffsetBetIds.Count = 0 Then pendingBetChecked = True
            End If

            If Not processed And (betsChanged Or Not betFound Or pendingBetChecked Or offsetDelayStarted Or stopLossTriggered) Then
                ' The fields are zeroed before the read, so a bet missing from the table, or an
                ' API status outside M, U and MU, reads as zero rather than as stale stakes.
                unmatchedStake = 0
                unmatchedOdds = 0
                matchedStake = 0
                matchedOdds = 0
                getMatchedAndUnmatched(betRef, matchedStake, matchedOdds, unmatchedStake, unmatchedOdds)
                If matchedStake <> 0 Or unmatchedStake <> 0 Then betFound = True
                If matchedStake <> 0 Then
                    ' Year 1 is the unset Date default, so this block runs once: on the first pass
                    ' that sees matched stake.
                    If betMatchedTime.Year = 1 Then
                        'Start offset timer
                        If Not tb.historicMarket Then
                            betMatchedTime = Now
                        Else
                            betMatchedTime = MainForm.HistoricTimeLine.currentTime
                        End If
                        ' The Decimal offsetDelay is tested as a Boolean, so any non-zero delay
                        ' starts the timer.
                        If offsetDelay Then
                            offsetDelayStarted = True
                            If Not tb.historicMarket Then
                                logDiagnostic(tb, String.Format("Tick offset delay timer started for ref:{0} at {1}. Delay time:{2}", betRef, Now, offsetDelay), Nothing)
                                ' Example: an offsetDelay of 2.5 gives one callback after 2500 ms.
                                offsetDelayTimer = New Threading.Timer(AddressOf offsetDelayTimerCallBack, Nothing, CInt(offsetDelay * 1000), Threading.Timeout.Infinite)
                            Else
                                logDiagnostic(tb, String.Format("Tick offset delay timer started for ref:{0} at {1}. Delay time:5 ms", betRef, MainForm.HistoricTimeLine.currentTime), Nothing)
                                ' Replay uses the same due time, but the timer then repeats every
                                ' 5 ms. Each callback rechecks the elapsed replay time below until
                                ' the delay has passed.
                                offsetDelayTimer = New Threading.Timer(AddressOf offsetDelayTimerCallBack, Nothing, CInt(offsetDelay * 1000), 5)
                            End If
                        End If
                    End If
                End If
                If betFound And Not updateInProgress Then 'This check precludes tick offset processing when Excel bet update cancels and replaces the original bet in test mode
                    timeElapsed = sw.ElapsedMilliseconds
                    ' Zero stakes within one second of construction are taken as the bets table
                    ' not showing the bet yet. After that, zero stakes reach processTickOffset,
                    ' which ends the instance as cancelled.
                    If unmatchedStake <> 0 Or matchedStake <> 0 Or timeElapsed >= 1000 Then
                        delayInc = 0
                        If offsetDelayStarted Then
                            If Not tb.historicMarket Then
                                delayCheck = Now.Subtract(betMatchedTime)
                            Else
                                delayCheck = MainForm.HistoricTimeLine.currentTime.Subtract(betMatchedTime)
                            End If
                            ' Milliseconds since the first match, on the same clock that recorded
                            ' it.
                            delayInc = delayCheck.TotalMilliseconds
                        End If
                        ' Example: an offsetDelay of 2 needs delayInc of at least 2000. The timer
                        ' is disposed so the repeating replay callbacks stop.
                        If delayInc >= offsetDelay * 1000 And offsetDelayStarted Then
                            offsetDelayStarted = False
                            offsetDelayTimer.Dispose()
                        End If
                        If Not offsetDelayStarted Then processTickOffset()
                    Else
                        logD("Tick offset/stop loss not processed for " & betRef & " because bet is missing from bets manager and was added " & timeElapsed & " ms ago")
                    End If
                End If
            ElseIf processed And sw.IsRunning Then
                ' The timer exists only if a delay was started, hence the Nothing check.
                If Not IsNothing(offsetDelayTimer) Then offsetDelayTimer.Dispose()
                ' Markers are cleared before the handlers go. sw.Stop below makes this branch run
                ' only once.
                updateLadderIndicator(True)
                logD("Finalising tick offset ref:" & betRef.ToString)
                sw.Stop()
                RemoveHandler tb.betsUpdated, AddressOf betsUpdated
                RemoveHandler myLadderGrid.tickOffsetChanged, AddressOf tickOffsetChanged
                RemoveHandler myLadderGrid.stopLossChanged, AddressOf stopLossChanged
                RemoveHandler tb.marketLoaded, AddressOf marketLoaded
                RemoveHandler PlaceBets.updateBetBegin, AddressOf updateBetBegin
                RemoveHandler PlaceBets.updateBetEnd, AddressOf updateBetEnd
                RemoveHandler Excel.updateBetBegin, AddressOf updateBetBegin
                RemoveHandler Excel.updateBetEnd, AddressOf updateBetEnd
                RemoveHandler MainForm.historicTimeLineStopped, AddressOf historicTimeLineStopped
                RemoveHandler PlaceBets.betCancelled, AddressOf betCancelled
                RemoveHandler Excel.betCancelled, AddressOf excelBetCancelled
                RemoveHandler FillOrKill.betFillOrKilled, AddressOf betFillOrKilled
                RemoveHandler ManualStopLoss.manualStopLossFired, AddressOf manualStopLossFired
                RemoveHandler LadderPanel.newLadderCreated, AddressOf newLadderCreated
                RemoveHandler LadderPanel.ladderSelectionChanged, AddressOf ladderSelectionChanged
                If Not stopLoss = 0 Or Not fixedStopLossOdds = 0 Then
                    logD("Finalising stop loss ref:" & betRef.ToString)
                    RemoveHandler tb.pricesDisplayUpdated, AddressOf pricesUpdated
                    RemoveHandler tb.stopLossCancelled, AddressOf stopLossCancelled
                    decStopLossCount()
                End If
            End If
        Catch ex As Exception
            logD("Error processing tick offset/stop loss:" & ex.ToString)
        End Try

    End Sub

    ''' <summary>
    ''' Runs on every price display refresh of the tab, so it must stay quick. It returns early
    ''' while anything is in flight (pending placements, unseen offset ids, an edit) or when the bet
    ''' is unknown, processed, or the market is closed.
    ''' </summary>
    Private Sub pricesUpdated(ByVal _tb As betfairTabPage)

        Try
            If pendingOffsetBetIds.Count > 0 Then checkPendingOffsetBets()
            If processed Or updateInProgress Or Not betFound Or pendingBets > 0 Or pendingOffsetBetIds.Count > 0 Or tb.marketClosed Then Exit Sub
            If Not stopLossTriggered And enableStopLoss And Not stopLossIsCancelled And enableTestStopLoss Then
                Dim newStop, currentPrice As Decimal
                'N.B. Ensure all time consuming operations are processed asynchronously to prevent ladder update delay
                If placedStake > 0 Then
                    ' placedStake stays zero until processTickOffset records matched stake, so no
                    ' stop is watched before the bet matches. Example: a back matched at 3.0 with
                    ' a fixed stop of 3.2 on a 0.05 ladder converts to 4 ticks, and the fixed odds
                    ' are dropped so the stop can slide.
                    If fixedStopLossOdds <> 0 And slidingStopLoss Then
                        'Fixed stop loss odds specified and doing a trailing/sliding stop loss so convert the fixed odds to ticks from the bet odds
                        Dim newTicks As Integer = getNewStopLossTicks(betRef.ToString, fixedStopLossOdds)
                        If newTicks > 0 Then
                            stopLoss = newTicks
                            fixedStopLossOdds = 0
                            stopLossTicksAsPerc = False
                        End If
                    End If
                    If offsetBetType = "B" Then
                        'Trailing stop loss check for original lay bet
                        If fixedStopLossOdds = 0 Then
                            ' For an original lay the position loses as prices fall. The stop
                            ' therefore sits stopLoss ticks below stopLossOdds and is tested
                            ' against the best lay price.
                            newStop = tb.minusTicks(getNearestOdds(stopLossOdds, 1, tb.asianMarket, False, False, 1.5D, 999.5D, 1D), stopLoss, stopLossTicksAsPerc)
                        Else
                            newStop = fixedStopLossOdds
                        End If
                        currentPrice = getBestLayPrice()
                        ' Fires one tick below the current best lay price, and a zero price is
                        ' ignored. Example on the standard ladder: stopLossOdds 3.0 with 2 ticks
                        ' puts the stop at 2.96, and a best lay of 2.96 fires at 2.94.
                        If currentPrice <= newStop And currentPrice <> 0 Then
                            fireStopLoss(tb.minusTicks(currentPrice, 1, False))
                        ElseIf currentPrice > stopLossOdds And slidingStopLoss Then
                            stopLossOdds = currentPrice
                            updateStopLossIndicator(False)
                        End If
                    Else
                        'Trailing stop loss check for original back bet
                        Dim maxOdds As Decimal
                        ' Without level loss, a price beyond the cap does not fire. Example:
                        ' stopLossOdds 3.0 gives maxOdds (3.0 - 1) * 2 + 1 = 5.0, so a jump to 5.5
                        ' is skipped; levelLoss lifts the cap to 1000.
                        If levelLoss Then
                            maxOdds = 1000
                        Else
                            maxOdds = ((stopLossOdds - 1) * 2) + 1
                        End If
                        If fixedStopLossOdds = 0 Then
                            newStop = tb.addTicks(getNearestOdds(stopLossOdds, 2, tb.asianMarket, False, False, 1.5D, 999.5D, 1D), stopLoss, stopLossTicksAsPerc)
                        Else
                            newStop = fixedStopLossOdds
                        End If
                        currentPrice = getBestBackPrice()
                        If currentPrice >= newStop And currentPrice <> 0 And currentPrice <= maxOdds Then
                            ' Fires one tick above the best back price, for the lay stop-loss bet.
                            fireStopLoss(tb.addTicks(currentPrice, 1, False))
                        ElseIf currentPrice < stopLossOdds And currentPrice <> 0 And slidingStopLoss Then
                            ' A sliding stop moves stopLossOdds down as the price shortens.
                            stopLossOdds = currentPrice
                            updateStopLossIndicator(False)
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            logD("Error monitoring stop loss price update:" & ex.ToString)
        End Try

    End Sub

    ''' <summary>
    ''' Marks the stop as triggered and cancels every unmatched offset bet and any unmatched
    ''' remainder of the original. processStopLoss places the stop-loss bet later, once stakes have
    ''' settled; it is placed at once only when no offset is configured and the original is already
    ''' fully matched.
    ''' </summary>
    Private Sub fireStopLoss(ByVal odds As Decimal)

        Dim offsetMatchedStake, offsetMatchedOdds, offsetUnmatchedStake, offsetUnmatchedOdds As Decimal
        Try
            ' Nothing fires once the instance has been ended.
            If processed Then Exit Sub
            stopLossPlaceOdds = odds
            ' stopLossTriggered keeps betsUpdatedMainThread re-reading stakes on every pass, and
            ' stops marketLoaded from ending the instance.
            stopLossTriggered = True
            logD("Stop loss triggered for bet id:" & betRef.ToString & " at odds:" & odds.ToString)
            'Cancel unmatched offset bets
            For i = 0 To offsetBetIds.Count - 1
                getMatchedAndUnmatched(offsetBetIds(i), offsetMatchedStake, offsetMatchedOdds, offsetUnmatchedStake, offsetUnmatchedOdds)
                If offsetUnmatchedStake > 0 Then
                    logD("Firing stop loss. Cancelling offset order:" & offsetBetIds(i).ToString)
                    cancelReqComplete = False
                    tb.cancelBetByRef(offsetBetIds(i).ToString, "Stop loss cancel offset bet", False, AddressOf cancelBetByRefCallBack)
                    ' Historic replay waits here, pumping the message loop every 10 ms, until
                    ' cancelBetByRefCallBack sets cancelReqComplete. Live markets carry on without
                    ' waiting.
                    If tb.historicMarket Then
                        Do
                            Application.DoEvents()
                            Threading.Thread.Sleep(10)
                        Loop Until cancelReqComplete
                    End If
                End If
            Next
            'Cancel unmatched original bet
            If unmatchedStake > 0 Then
                ' Uses the unmatchedStake field from the last betsUpdatedMainThread read.
                logD("Firing stop loss. Cancelling order:" & betRef.ToString)
                cancelReqComplete = False
                tb.cancelBetByRef(betRef.ToString, "Stop loss cancel original order", False, AddressOf cancelBetByRefCallBack)
                If tb.historicMarket Then
                    Do
                        Application.DoEvents()
                        Threading.Thread.Sleep(10)
                    Loop Until cancelReqComplete
                End If
            Else
                logD("Firing stop loss. order:" & betRef.ToString & " not cancelled because fully matched.")
                ' With an offset configured, processStopLoss is left to processTickOffset on a
                ' later bets refresh, after the cancels show in the table.
                If offset = 0 And fixedOdds = 0 And Not stopLossIsCancelled Then processStopLoss()
            End If
        Catch ex As Exception
            logD("Error firing stop loss:" & ex.ToString)
        End Try

    End Sub

    Private Sub cancelBetByRefCallBack()

        cancelReqComplete = True

    End Sub

    ''' <summary>
    ''' Offsets only the stake matched since the last pass (matchedStake minus placedStake), at odds
    ''' taken from that chunk's own average price. It then hands over to processStopLoss and
    ''' refreshes the ladder markers.
    ''' </summary>
    Private Sub processTickOffset()

        Try
            logD("Processing tick offset for ref:" & betRef.ToString & ", ticks:" & offset & ", fixed odds:" & fixedOdds.ToString & ", level profit:" & levelProfit)
            ' This fillPerc local shadows the field, while Me.fillPerc is the configured
            ' threshold. Example: 30 matched out of 40 gives 75.
            Dim placeOdds, totalProfit, fillPerc As Decimal
            Dim placedBetType As String = "P"
            If matchedStake > 0 Then
                fillPerc = matchedStake / (matchedStake + unmatchedStake) * 100
            Else
                fillPerc = 0
            End If
            ' Despite its name, totalProfit starts as the stake not yet offset, and it becomes the
            ' offset bet's stake.
            totalProfit = matchedStake - placedStake
            If betType = "B" Then
                offsetBetType = "L"
            Else
                offsetBetType = "B"
            End If
            If totalProfit > 0 And (offset <> 0 Or fixedOdds <> 0) Then
                ' Reaching a threshold below 100 cancels the original's unmatched remainder; a
                ' threshold of 100 never cancels.
                If fillPerc >= Me.fillPerc And Me.fillPerc < 100 Then tb.cancelBetByRef(betRef.ToString, "Remainder of tick offset bet cancelled because fill percentage " & Me.fillPerc.ToString & "% reached.", False, Nothing)
                ' With tickOffsetWaitFullMatch set (and the tab's "Don't wait for match" not
                ' ticked), no offset is placed until the fill threshold is reached. Otherwise each
                ' newly matched chunk gets its own offset.
                If totalProfit > 0 And Not (My.Settings.tickOffsetWaitFullMatch And Not dontWaitMatch) Or totalProfit > 0 And My.Settings.tickOffsetWaitFullMatch And fillPerc >= Me.fillPerc Then
                    If placedStake > 0 Then
                        ' Average odds of just the new chunk. Example: with 10 already offset at
                        ' 3.0 and now 20 matched at an average of 2.5, the result is (20*1.5 -
                        ' 10*2.0)/10 + 1 = 2.0.
                        placeOdds = Math.Round((matchedStake * (matchedOdds - 1) - placedStake * (placedOdds - 1)) / totalProfit + 1, 2)
                    Else
                        placeOdds = Math.Round(matchedOdds, 2)
                    End If
                    ' Keeps the chunk's entry odds before placeOdds is shifted, for the
                    ' level-profit stake below.
                    Dim newTotalProfit As Decimal = placeOdds
                    If fixedOdds = 0 Then
                        If betType = "L" Then
                            ' A lay is offset by a back some ticks higher, and a back by a lay
                            ' some ticks lower.
                            placeOdds = tb.addTicks(getNearestOdds(placeOdds, 1, tb.asianMarket, False, False, 1.5D, 999.5D, 1D), offset, asPerc)
                        Else
                            placeOdds = tb.minusTicks(getNearestOdds(placeOdds, 2, tb.asianMarket, False, False, 1.5D, 999.5D, 1D), offset, asPerc)
                        End If
                    Else
                        If betType = "L" Then
                            placeOdds = getNearestOdds(fixedOdds, 1, tb.asianMarket, False, False, 1.5D, 999.5D, 1D)
                        Else
                            placeOdds = getNearestOdds(fixedOdds, 2, tb.asianMarket, False, False, 1.5D, 999.5D, 1D)
                        End If
                    End If
                    ' With no unmatched stake left, this is the final offset. The token "" instead
                    ' of "P" tells betPlaced that it is not partial.
                    If unmatchedStake = 0 Then
                        tickOffsetProcessed = True
                        placedBetType = ""
                        If stopLoss = 0 And fixedStopLossOdds = 0 Then
                            'Tick offset and stop loss processed so switch off any further processing of price updates
                            processed = True
                        End If
                    End If
                    ' A chunk below 0.01 is skipped and placedStake is left unchanged, so that
                    ' stake joins the next chunk.
                    If totalProfit >= 0.01 Then
                        placedStake = matchedStake
                        ' The stop's reference odds are set only once, from the first matched
                        ' average.
                        If stopLossOdds = 0 Then stopLossOdds = matchedOdds
                        placedOdds = matchedOdds
                        If levelProfit Then
                            ' Level profit scales the stake by entry odds over exit odds, weighted
                            ' by offsetIfLosePerc. Example: a back of 10 at 3.0 offset at 2.5 at
                            ' 100% gives 10 + (3.0/2.5*10 - 10) = 12 to lay.
                            totalProfit += (newTotalProfit / placeOdds * totalProfit - totalProfit) * (offsetIfLosePerc / 100)
                            ' Back originals round the lay stake down; lay originals round the
                            ' back stake up.
                            If betType = "B" Then
                                totalProfit = RoundDown(totalProfit, 2)
                            Else
                                totalProfit = RoundUp(totalProfit, 2)
                            End If
                        End If
                        logD("Placing offset bet (orig ref:" & betRef.ToString & "): odds:" & placeOdds & ",stake:" & totalProfit & ",placed stake:" & placedStake & ",placed odds:" & placedOdds & ",unmatched stake:" & unmatchedStake & ",processed:" & processed)
                        ' Without allowInPlay, nothing is placed once the market is in play. The
                        ' chunk has already been counted in placedStake.
                        If allowInPlay Or Not allowInPlay And Not tb.marketInPlay Then
                            ' pendingBets goes up before placement and comes down in betPlaced,
                            ' which holds stop-loss work back until the callback arrives.
                            Threading.Interlocked.Increment(pendingBets)
                            pendingBetCallBack = True
                            backLaySelection(selecId, "Tick offset (orig ref:" & betRef.ToString & ")", placeOdds, totalProfit, offsetBetType, New BetCallBack(AddressOf betPlaced, CInt(Val(tb.inPlayDelay)), False), placedBetType)
                        End If
                    End If
                End If
            ElseIf offset = 0 And fixedOdds = 0 Then
                ' No offset configured: only the stop bookkeeping is updated, so the stop is sized
                ' against the full matched stake.
                If stopLossOdds = 0 Then stopLossOdds = matchedOdds
                placedStake = matchedStake
            ElseIf unmatchedStake = 0 Then
                'Tick offset bet fully matched. Allow stop loss processing to continue.
                tickOffsetProcessed = True
                ' Nothing new to offset and the original fully matched, so the spreadsheet link is
                ' told "F" and the offset is complete.
                setExcelTickOffsetRef(betRef, "F", False)
                If stopLoss = 0 And fixedStopLossOdds = 0 Then
                    'Stop loss disabled so switch off any further processing of price updates
                    processed = True
                End If
            End If
            ' Runs on every pass while a stop is configured and not cancelled; processStopLoss
            ' itself waits until every bet has settled.
            If (Not stopLoss = 0 Or Not fixedStopLossOdds = 0) And Not stopLossIsCancelled Then processStopLoss()
            If unmatchedStake = 0 And matchedStake = 0 Then
                'Offset bet (and stop loss) cancelled because stake no longer available in bets manager
                logD("Tick offset/stop loss deactivated because ref:" & betRef.ToString & " is cancelled.")
                processed = True
            End If
            ' Redraws the markers from the stakes just read.
            updateLadderIndicator(False)
        Catch ex As Exception
            logD("Error processing tick offset bet: " & ex.ToString)
        End Try

    End Sub

    ''' <summary>
    ''' Acts only once offset bets exist and are all visible, or when no offset is configured. It
    ''' also needs every offset and the original fully matched, with no placement pending. Then it
    ''' either sizes and places the stop-loss bet if the stop fired, or ends the instance because
    ''' the offset has completed.
    ''' </summary>
    Private Sub processStopLoss()

        Dim offsetMatchedStake, offsetMatchedOdds, offsetUnmatchedStake, offsetUnmatchedOdds As Decimal
        Try
            'N.B. Stop loss odds and counters will be set to bet odds and stakes by tickOffset processing if not called back before stop loss processing
            Dim fullyMatched As Boolean = True
            logD("Processing stop loss for ref:" & betRef.ToString & ", ticks:" & stopLoss & ", fixed odds:" & fixedStopLossOdds.ToString & ", level loss:" & levelLoss & ", sliding:" & slidingStopLoss & ", chase:" & chaseStopLoss & ", allow in play:" & allowStopLossInPlay)
            If offsetBetIds.Count > 0 And pendingOffsetBetIds.Count = 0 Or offset = 0 And fixedOdds = 0 Then 'Offset bets exist and placed
                Dim matchedProfit, totalOffsetMatchedStake, offsetMatchedProfit, origMatchedStake, stopLossStake As Decimal
                ' Rebuilt on each pass from the current matched state of the offset bets.
                matchedOffsetBetIds.Clear()
                totalOffsetMatchedStake = 0
                offsetMatchedProfit = 0
                If offsetBetIds.Count Then
                    For i = 0 To offsetBetIds.Count - 1
                        getMatchedAndUnmatched(offsetBetIds(i), offsetMatchedStake, offsetMatchedOdds, offsetUnmatchedStake, offsetUnmatchedOdds)
                        If offsetMatchedStake > 0 Then
                            totalOffsetMatchedStake += offsetMatchedStake
                            offsetMatchedProfit += (offsetMatchedStake * (offsetMatchedOdds - 1))
                            matchedOffsetBetIds.Add(offsetBetIds(i).ToString, offsetBetIds(i))
                        End If
                        If offsetUnmatchedStake > 0 Then
                            fullyMatched = False
                        End If
                    Next
                End If
                ' Profit on the original's matched stake if it wins. Example: 10 at 3.0 gives 20.
                matchedProfit = (matchedOdds - 1) * matchedStake
                origMatchedStake = matchedStake
                If unmatchedStake > 0 Then
                    fullyMatched = False
                End If
                If fullyMatched And pendingBets = 0 Then
                    If stopLossTriggered Then
                        'Stop loss bet placed
                        'N.B The offset bet(s) will always be fully traded before the stop loss bet is triggered.
                        'Also, when betType is "B" stopLoss relates to an offset bet of type "L" and vv.
                        processed = True
                        ' Without level loss, the stop closes whatever matched stake the offsets
                        ' have not yet covered.
                        stopLossStake = placedStake - totalOffsetMatchedStake
                        If stopLossStake > 0 Then 'There is still stake to offset either totally or partially when loss levelled.
                            If levelLoss Then
                                ' Level loss sizes the stake so both outcomes lose the same
                                ' amount. Example: a back of 10 at 3.0 with nothing offset and a
                                ' stop at 4.0 gives (20 - 0 - (0 - 10)) / 4.0 = 7.5, losing 2.5
                                ' either way.
                                stopLossStake = (matchedProfit - offsetMatchedProfit - (totalOffsetMatchedStake - origMatchedStake)) / stopLossPlaceOdds
                                If offsetBetType = "B" Then
                                    stopLossStake = RoundUp(stopLossStake, 2)
                                Else
                                    stopLossStake = RoundDown(stopLossStake, 2)
                                End If
                            End If
                            If stopLossStake >= 0.01 Then
                                If offsetBetType = "B" Then
                                    currentProfit = offsetMatchedProfit
                                    currentLiab = matchedProfit
                                Else
                                    currentProfit = matchedProfit
                                    currentLiab = offsetMatchedProfit
                                End If
                                logD("Placing stop loss bet for ref:" & betRef.ToString & ". Stake:" & stopLossStake & ", odds:" & stopLossPlaceOdds)
                                ' The same in-play rule as for offsets, but governed by
                                ' allowStopLossInPlay.
                                If allowStopLossInPlay Or Not allowStopLossInPlay And Not tb.marketInPlay Then
                                    Threading.Interlocked.Increment(pendingBets)
                                    pendingBetCallBack = True
                                    backLaySelection(selecId, "Stop loss", stopLossPlaceOdds, stopLossStake, offsetBetType, New BetCallBack(AddressOf betPlaced, CInt(Val(tb.inPlayDelay)), False), "S")
                                End If
                            Else
                                logD("Could not place stop loss for ref:" & betRef.ToString & " because stake of " & stopLossStake.ToString & " is less than 0.01")
                            End If
                        End If
                    ElseIf offset <> 0 Or fixedOdds <> 0 Then
                        'Stop loss not triggered i.e. stop loss cancelled because offset bet fully matched.
                        logD("Stop loss for ref:" & betRef.ToString & " cancelled because offset bet fully matched or cancelled.")
                        processed = True
                    End If
                End If
            End If
        Catch ex As Exception
            logD("Error processing stop loss:" & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Runs the spreadsheet update on a background thread, and only when the tab has a tb.xl link.
    ''' </summary>
    Private Sub setExcelTickOffsetRef(ByVal ref As String, ByVal tickOffsetRef As String, Optional ByVal partialOffsetBet As Boolean = False)

        Try
            If Not IsNothing(tb.xl) Then
                Dim t As New Threading.Thread(AddressOf setExcelTickOffsetRefThread)
                t.IsBackground = True
                Dim args As New tickOffsetRefParams
                args.ref = ref
                args.selecId = selecId
                args.selecName = selecName
                args.tickOffsetRef = tickOffsetRef
                args.partialOffsetBet = partialOffsetBet
                t.Start(args)
            End If
        Catch ex As Exception

        End Try

    End Sub

    Private Sub setExcelTickOffsetRefThread(ByVal offsetParams As tickOffsetRefParams)

        Try
            tb.xl.addTickOffsetBetRef(offsetParams.ref, offsetParams.tickOffsetRef, offsetParams.selecName, offsetParams.partialOffsetBet)
        Catch ex As Exception

        End Try

    End Sub

    Private Sub newLadderCreated()

        lastLadderIndicatorOdds = 0
        lastLadderStopLossIndicatorOdds = 0
        updateLadderIndicator(False)

    End Sub

    ''' <summary>
    ''' Draws the offset marker only while the bet is wholly unmatched, at the odds the offset would
    ''' use. Once anything matches, or clearing is asked for, the previous marker is removed by
    ''' raising it with stake zero. The stop marker is then always refreshed.
    ''' </summary>
    Private Sub updateLadderIndicator(ByVal clearIndicator As Boolean)

        Try
            Dim offsetOdds As Decimal
            ' The Integer offset is used as a Boolean, so a fixed-odds offset with zero ticks
            ' draws no marker.
            If offset Then
                If matchedStake = 0 And unmatchedStake > 0 And Not clearIndicator Then
                    If betType = "L" Then
                        offsetOdds = tb.addTicks(getNearestOdds(unmatchedOdds, 2, tb.asianMarket, False, False, 1.5D, 999.5D, 1D), offset, asPerc)
                    Else
                        offsetOdds = tb.minusTicks(getNearestOdds(unmatchedOdds, 1, tb.asianMarket, False, False, 1.5D, 999.5D, 1D), offset, asPerc)
                    End If
                    ' A moved marker is first removed at its old odds, then raised at the new
                    ' ones.
                    If lastLadderIndicatorOdds <> 0 And lastLadderIndicatorOdds <> offsetOdds Then RaiseEvent tickOffsetIndicatorUpdated(selecId, tb.currentMarketId, lastLadderIndicatorOdds, 0, betType)
                    If lastLadderIndicatorOdds <> offsetOdds Then RaiseEvent tickOffsetIndicatorUpdated(selecId, tb.currentMarketId, offsetOdds, unmatchedStake, betType)
                    lastLadderIndicatorOdds = offsetOdds
                Else
                    If lastLadderIndicatorOdds <> 0 Then
                        RaiseEvent tickOffsetIndicatorUpdated(selecId, tb.currentMarketId, lastLadderIndicatorOdds, 0, betType)
                        lastLadderIndicatorOdds = 0
                    End If
                End If
            End If
            updateStopLossIndicator(clearIndicator)
        Catch ex As Exception
            logD("Error updating ladder tick offset indicator:" & ex.ToString)
        End Try

    End Sub

    ''' <summary>
    ''' Works out the stop marker from the fixed odds, or from stopLossOdds shifted stopLoss ticks
    ''' against the bet. It redraws only when the odds change or clearing is asked for, then
    ''' remembers the odds.
    ''' </summary>
    Private Sub updateStopLossIndicator(ByVal clearIndicator As Boolean)

        Try
            Dim slOdds As Decimal
            If stopLoss <> 0 Or fixedStopLossOdds <> 0 Then
                If fixedStopLossOdds = 0 Then
                    slOdds = stopLossOdds
                Else
                    slOdds = fixedStopLossOdds
                End If
                If slOdds <> 0 And fixedStopLossOdds = 0 Then
                    If betType = "L" Then
                        slOdds = tb.minusTicks(getNearestOdds(slOdds, 1, tb.asianMarket, False, False, 1.5D, 999.5D, 1D), stopLoss, stopLossTicksAsPerc)
                    Else
                        slOdds = tb.addTicks(getNearestOdds(slOdds, 2, tb.asianMarket, False, False, 1.5D, 999.5D, 1D), stopLoss, stopLossTicksAsPerc)
                    End If
                End If
                If lastLadderStopLossIndicatorOdds <> 0 And (slOdds <> lastLadderStopLossIndicatorOdds Or clearIndicator) Then RaiseEvent stopLossIndicatorUpdated(selecId, tb.currentMarketId, lastLadderStopLossIndicatorOdds, 0, betType)
                If slOdds <> 0 And Not clearIndicator And slOdds <> lastLadderStopLossIndicatorOdds Then RaiseEvent stopLossIndicatorUpdated(selecId, tb.currentMarketId, slOdds, placedStake, betType)
                lastLadderStopLossIndicatorOdds = slOdds
            End If
        Catch ex As Exception
            logD("Error updating stop loss indicator:" & ex.ToString)
        End Try

    End Sub

    ''' <summary>
    ''' Handles a drag of the offset marker on the ladder. If the dragged marker's old price equals
    ''' this bet's projected offset odds on the same selection, the new price is converted to a tick
    ''' count from the bet odds and becomes offset, with percentage mode turned off.
    ''' </summary>
    Private Sub tickOffsetChanged(ByVal offsetBetType As String, ByVal oldPrice As Decimal, ByVal newPrice As Decimal, ByVal marketId As Integer, ByVal selecId_ As Long)

        Try
            If offsetBetType = betType Then Exit Sub 'Tick offset updated on the opposite ladder
            ' The marker is shown only while nothing has matched, so only then can a drag refer to
            ' this bet.
            If matchedStake = 0 And unmatchedStake > 0 Then
                Dim offsetOdds As Decimal
                If betType = "L" Then
                    offsetOdds = tb.addTicks(getNearestOdds(unmatchedOdds, 2, tb.asianMarket, False, False, 1.5D, 999.5D, 1D), offset, asPerc)
                Else
                    offsetOdds = tb.minusTicks(getNearestOdds(unmatchedOdds, 1, tb.asianMarket, False, False, 1.5D, 999.5D, 1D), offset, asPerc)
                End If
                If offsetOdds = oldPrice And selecId_ = selecId Then
                    Dim newOffset As Integer = getNewTickOffset(betRef.ToString, newPrice)
                    If newOffset > 0 Then
                        offset = newOffset
                        asPerc = False
                        updateLadderIndicator(False)
                    End If
                End If
            End If
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Works like tickOffsetChanged, but for the stop marker. A dragged stop always becomes a tick
    ''' distance, and any fixed stop odds are dropped.
    ''' </summary>
    Private Sub stopLossChanged(ByVal offsetBetType As String, ByVal oldPrice As Decimal, ByVal newPrice As Decimal, ByVal marketId As Integer, ByVal selecId_ As Long)

        Try
            If offsetBetType = betType Then Exit Sub 'Stop loss updated on the opposite ladder
            Dim slOdds As Decimal
            If fixedStopLossOdds = 0 Then
                slOdds = stopLossOdds
            Else
                slOdds = fixedStopLossOdds
            End If
            If fixedStopLossOdds = 0 Then
                If betType = "L" Then
                    slOdds = tb.minusTicks(getNearestOdds(slOdds, 1, tb.asianMarket, False, False, 1.5D, 999.5D, 1D), stopLoss, stopLossTicksAsPerc)
                Else
                    slOdds = tb.addTicks(getNearestOdds(slOdds, 2, tb.asianMarket, False, False, 1.5D, 999.5D, 1D), stopLoss, stopLossTicksAsPerc)
                End If
            End If
            If slOdds = oldPrice And selecId_ = selecId Then
                Dim newStop As Integer = getNewStopLossTicks(betRef.ToString, newPrice)
                If newStop > 0 Then
                    stopLoss = newStop
                    stopLossTicksAsPerc = False
                    fixedStopLossOdds = 0
                    updateStopLossIndicator(False)
                End If
            End If
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' A selecId_ of 0 cancels stops on every selection. The instance ends at once only if no
    ''' offset is configured or the offset has completed; otherwise it keeps offsetting without a
    ''' stop.
    ''' </summary>
    Private Sub stopLossCancelled(ByVal selecId_ As Integer)

        Try
            If (selecId_ = 0 Or selecId_ = selecId) AndAlso (stopLoss <> 0 Or fixedStopLossOdds <> 0) Then
                stopLossIsCancelled = True
                If offset = 0 And fixedOdds = 0 Or tickOffsetProcessed Then processed = True
                ' betRef is used as a Boolean, so a zero ref logs N/A.
                If betRef Then
                    logD("Stop loss cancelled, order id:" & betRef.ToString)
                Else
                    logD("Stop loss cancelled, order id:N/A")
                End If
            End If
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Counts ladder steps from odds back to the matched odds of the "F" row. Example: a back
    ''' matched at 3.0 with a new stop at 3.2 on a 0.05 ladder steps 3.15, 3.1, 3.05, 3.0, giving 4.
    ''' Odds on the wrong side, a missing row or an error give 0, which callers treat as no change.
    ''' </summary>
    Private Function getNewStopLossTicks(ByVal ref As String, ByVal odds As Decimal) As Integer
        'Converts a new stop loss fixed odds bet ref to the corresponding number of ticks from the original bet odds
        Try
            Dim key(1) As Object
            key(0) = ref
            key(1) = "F"
            Dim tabPageRow As DataRow = tb.BetsManData.Rows.Find(key)
            Dim modifiedOdds, betOdds As Decimal
            Dim newTicks As Integer = 0
            If Not IsNothing(tabPageRow) Then 'This handles circumstance when tick offset does not have matched stake and therefore no data in tab page bets manager datagrid view
                betOdds = getVal(tabPageRow.Item("odds").ToString)
                modifiedOdds = odds
                If tabPageRow.Item("type") = "B" Then
                    If modifiedOdds > betOdds Then
                        newTicks = 0
                        ' An off-ladder odds value still ends the loop at the first step at or
                        ' below betOdds.
                        Do While modifiedOdds > betOdds
                            newTicks += 1
                            modifiedOdds = getPrevOdds(modifiedOdds, tb.binaryMarket, tb.asianMarket)
                        Loop
                    End If
                Else
                    If modifiedOdds < betOdds Then
                        newTicks = 0
                        Do While modifiedOdds < betOdds
                            newTicks += 1
                            modifiedOdds = getNextOdds(modifiedOdds, tb.binaryMarket, tb.asianMarket)
                        Loop
                    End If
                End If
            End If
            Return newTicks
        Catch ex As Exception
            Return 0
        End Try

    End Function

    ''' <summary>
    ''' Uses the unmatched row, because the offset marker exists only before any match. The
    ''' directions are the reverse of getNewStopLossTicks. Example: a lay at 3.0 with a new offset
    ''' price of 3.2 on a 0.05 ladder gives 4.
    ''' </summary>
    Private Function getNewTickOffset(ByVal ref As String, ByVal odds As Decimal) As Integer
        'Converts a new tick offset fixed odds bet ref to the corresponding number of ticks from the original bet odds
        Try
            Dim key(1) As Object
            key(0) = ref
            key(1) = "U"
            Dim tabPageRow As DataRow = tb.BetsManData.Rows.Find(key)
            Dim modifiedOdds, betOdds As Decimal
            Dim newTicks As Integer = 0
            If Not IsNothing(tabPageRow) Then
                betOdds = getVal(tabPageRow.Item("odds").ToString)
                modifiedOdds = odds
                If tabPageRow.Item("type") = "B" Then
                    If modifiedOdds < betOdds Then
                        newTicks = 0
                        Do While modifiedOdds < betOdds
                            newTicks += 1
                            modifiedOdds = getNextOdds(modifiedOdds, tb.binaryMarket, tb.asianMarket)
                        Loop
                    End If
                Else
                    If modifiedOdds > betOdds Then
                        newTicks = 0
                        Do While modifiedOdds > betOdds
                            newTicks += 1
                            modifiedOdds = getPrevOdds(modifiedOdds, tb.binaryMarket, tb.asianMarket)
                        Loop
                    End If
                End If
            End If
            Return newTicks
        Catch ex As Exception
            Return 0
        End Try

    End Function

    ''' <summary>
    ''' Callback for every offset and stop-loss placement. The new id goes into both lists, so
    ''' stop-loss work waits until the bets table shows it. The token gives the kind: "P" for a
    ''' partial offset, "" for the final offset, "S" for a stop loss.
    ''' </summary>
    Private Sub betPlaced(ByVal ref As Long, ByVal selecId As Integer, ByVal avgPriceMatched As Decimal, ByVal sizeMatched As Decimal, ByVal resultCode As String, ByVal token As String, tabIndex As Integer)

        logD(String.Format("betPlaced called back, ref:{0}, Orig ref:{1}, Avg price:{2}, Size matched:{3}, result code:{4}", ref, betRef, avgPriceMatched, sizeMatched, resultCode))
        Threading.Interlocked.Decrement(pendingBets)
        offsetBetIds.Add(ref)
        pendingOffsetBetIds.Add(ref)
        If token <> "S" Then
            setExcelTickOffsetRef(betRef.ToString, ref.ToString, token = "P")
        Else
            ' Stop-loss refs are written against the original ref with an "S" suffix.
            setExcelTickOffsetRef(betRef.ToString & "S", ref.ToString, False)
            If chaseStopLoss And levelLoss Then
                logD("Creating fill or update bet for stop loss bet ref:" & ref.ToString)
                ' A chased stop is handed to FillOrUpdate only when the tab's last refreshed
                ' market is this bet's market; the delay is passed in milliseconds.
                If marketId = tb.lastMarketIdRefreshed Then
                    Dim fou As New FillOrUpdate(ref, 0, selecName, 0, 0, chaseStopLossDelay * 1000, ausMarket, keepInPlay, offsetBetType, betRef, matchedOffsetBetIds, tb)
                End If
            End If
        End If
        pendingBetCallBack = False

    End Sub

    ''' <summary>
    ''' Builds a silent PlaceBets request for this selection that resubmits on suspension, and
    ''' places it on a background thread. Without allowInPlay it goes through
    ''' backLaySelectionThread, which checks the in-play state before and after placing.
    ''' </summary>
    Private Sub backLaySelection(ByVal selectionId As Long, ByVal desc As String, ByVal odds As Decimal, ByVal stake As Decimal, ByVal betType As String, ByVal callBack As BetCallBack, ByVal token As String)

        Dim PB As New PlaceBets
        PB.id = 0
        PB.selection = ""
        ' PB.id is the runner's index in the tab's market details, and stays 0 when no runner
        ' matches.
        For i = 0 To tb.marketDetails.runners.Length - 1
            If tb.marketDetails.runners(i).selectionId = selecId Then
                PB.id = i
                PB.selection = tb.marketDetails.runners(i).name
                Exit For
            End If
        Next
        PB.tabPage = tb
        PB.bidType = betType
        PB.odds = odds.ToString
        PB.stake = stake.ToString
        PB.closeTrade = False
        PB.tickTrade = False
        PB.ausMarket = ausMarket
        PB.marketId = marketId.ToString
        PB.selecIds = selectionId.ToString
        PB.subMarket = handicap.ToString
        PB.marketType = ""
        PB.multiBetDescription(0) = desc
        PB.autoBetUpdate = Nothing
        PB.silent = True
        PB.tradingMode = False
        PB.mirrorBet = False
        PB.resubmitOnSuspended = True
        ' The keep-in-play setting applies only to bets placed before the market goes in play.
        If Not tb.marketInPlay Then
            PB.inPlayBetType = keepInPlay
        Else
            PB.inPlayBetType = 0
        End If
        PB.callBack = callBack
        ' Historic replay registers the callback with the test order stream so that betPlaced
        ' still gets called.
        If tb.historicMarket Then exchAPI.bfOrderTestStream.addHistoricBetCallBack(callBack)
        PB.token = token
        If allowInPlay Then
            Dim t As New Threading.Thread(AddressOf PB.backLaySelection)
            t.IsBackground = True
            t.Start()
        Else
            Dim t As New Threading.Thread(AddressOf backLaySelectionThread)
            t.IsBackground = True
            t.Start(PB)
        End If

    End Sub

    ''' <summary>
    ''' Runs on its own thread, so the blocking waits below do not hold up the form.
    ''' </summary>
    Private Sub backLaySelectionThread(ByVal pb As Object)

        Try
            'Delay triggering of offset bet until after market price event triggered
            waitForNextPriceRefresh() 'This delay is to prevent an offset bet triggering when market will suspend after even though this is checked before placing
            Dim ref As String
            Dim inPlay As Boolean
            ' Cached prices are used when the tab's price refresh is for this market; otherwise
            ' the API is asked.
            If Val(tb.refreshPricesObj.currentMarketId) = marketId Then
                inPlay = tb.marketPricesDecomp.marketInPlay
            Else
                inPlay = checkMarketInPlay()
            End If
            ' No placement means no betPlaced callback, so pendingBets is lowered here instead.
            If inPlay Then
                Threading.Interlocked.Decrement(pendingBets)
                logD("Offset bet not placed for bet ref:" & betRef.ToString & " because -IPX Excel trigger modifier specified and market is in play.")
            Else
                ref = pb.backLaySelection()
                logD("Waiting for next price refresh to complete after tick offset ref:" & ref & " placed.")
                waitForNextPriceRefresh() 'We must call this twice because the currentPriceReq will be false if it hasn't been called back BEFORE the price event.
                waitForNextPriceRefresh()
                If Val(tb.refreshPricesObj.currentMarketId) = marketId Then
                    inPlay = tb.marketPricesDecomp.marketInPlay
                Else
                    inPlay = checkMarketInPlay()
                End If
                ' A bet placed just before the market went in play is cancelled directly through
                ' the API.
                If inPlay And ref <> "" Then
                    'Cancel offset bet unmatched if market in play
                    logD("Cancelling offset bet ref:" & ref.ToString & " because -IPX Excel trigger modifier specified and market detected in play after bet placed.")
                    cancelBet(ref)
                End If
            End If
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Blocks until the tab's next price refresh signals the event, then unregisters it. Any
    ''' exception ends the wait silently.
    ''' </summary>
    Private Sub waitForNextPriceRefresh()

        Try
            Dim refreshEvent As Threading.ManualResetEvent = tb.refreshPricesObj.getPriceRefreshWaitEvent()
            refreshEvent.WaitOne()
            tb.refreshPricesObj.removePriceRefreshWaitEvent(refreshEvent)
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Loops until getPrices returns without throwing, sleeping one second after each exception.
    ''' Any apiMsg other than "OK" is taken as not in play.
    ''' </summary>
    Private Function checkMarketInPlay() As Boolean

        Dim inPlayAPI As exchAPI
        Dim price As String
        Dim decompPrice As New DecompressedMarketPrices
        Dim apiMsg As String = ""

        inPlayAPI = New exchAPI
        Do
            Try
                price = inPlayAPI.getPrices(marketId, ausMarket, False, False, Nothing, My.Settings.pricesTimeout, apiMsg, 3, False, False, Date.MinValue)
            Catch ex As Exception
                Threading.Thread.Sleep(1000)
                Continue Do
            End Try
            Exit Do
        Loop
        If apiMsg = "OK" Then
            decompPrice.decompressMarketPrices(price, Nothing, tb.asianMarket)
            Return decompPrice.marketInPlay
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' Cancels one bet by id through the API with a 30000 ms timeout; errors are swallowed.
    ''' </summary>
    Private Sub cancelBet(ByVal ref As String)

        Try
            Dim BFAPI As New BetfairAPI(False)
            Dim cancelParms(0) As CancelBets
            cancelParms(0) = New CancelBets
            cancelParms(0).betId = CLng(Val(ref))
            BFAPI.cancelBets(cancelParms, marketId, False, 0, ausMarket, 30000)
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Adds a fake bet to the bets refresh and records it the way betPlaced does. With
    ''' enableTestStopLoss on, the fake bet is created fully matched at its stake and odds. params
    ''' is read late-bound for betType, stake and odds.
    ''' </summary>
    Private Sub testBet(ByVal params As Object)

        Dim betId As Long

        If Not enableTestStopLoss Then
            betId = tb.refreshBetsObj.addFakeBet(0, params.betType, params.stake, params.odds, 0, 0, 0, 0)
        Else
            betId = tb.refreshBetsObj.addFakeBet(0, params.betType, params.stake, params.odds, params.stake, params.odds, 0, 0)
        End If
        Threading.Interlocked.Decrement(pendingBets)
        offsetBetIds.Add(betId)
        pendingOffsetBetIds.Add(betId)

    End Sub

    ''' <summary>
    ''' Cancels a fake bet on a background thread, so the caller does not wait for it.
    ''' </summary>
    Private Sub cancelFakeBet(ByVal id As Long)

        Dim t As New Threading.Thread(AddressOf cancelFakeBetThread)
        t.IsBackground = True
        t.Start(id)

    End Sub

    Private Sub cancelFakeBetThread(ByVal id As Object)

        tb.refreshBetsObj.cancelFakeBet(id)

    End Sub

End Class
