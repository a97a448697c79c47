' Turns the tab's current market into batches of bets: backing every runner at one price and
' stake, closing open positions with level-profit or alternative level-profit bets from the
' BetsData table, and hedging ladder positions from the green-up dictionary. Each method fills
' parallel arrays (market id, sub-market, selection id and name, bet type, odds, stake, reason and
' optional risk settings) and passes them in one multiBet call. When the caller asks for
' verification, the back-field and close-positions methods instead queue their bets in the bets
' manager panel, then focus the top new bet. Hedging runs on a background thread and reads the
' green-up entries under the profit-and-loss lock. Every method swallows its exceptions, so a
' failure ends the batch without any report.
Imports System.Threading
Imports TimeZoneConverter
Imports Microsoft.Web.WebView2.WinForms
Imports Microsoft.Web.WebView2.Core


Partial Public Class betfairTabPage
    Inherits TabPage



    ''' <summary>
    ''' When True, backField doubles the liability shown in its prompt and also queues place-market
    ''' bets in the bets manager, while placeMultiGreenUpBets returns at once without doing
    ''' anything.
    ''' </summary>
    Public Property showPlaceMarketSelected As Boolean
    ''' <summary>
    ''' Backs every eligible runner at one price and stake; odds1 and stake1, when odds1 is nonzero,
    ''' replace the odds and stake text boxes, and comFunction only changes the reason text on the
    ''' BetsData path.
    ''' </summary>
    Public Sub backField(ByVal runInBackground As Boolean, ByVal verifyBetsChecked As Boolean, Optional ByVal odds1 As Decimal = 0, Optional ByVal stake1 As Decimal = 0, Optional ByVal comFunction As Boolean = False)
        '1. Field backing
        '2. Each section in the stakes tab has a button. This button backs the field.
        Try
            Dim i, fieldNum As Integer
            Dim marketIds() As String = Nothing
            Dim subMarkets() As String = Nothing
            Dim selectionsIds() As String = Nothing
            Dim selectionNames() As String = Nothing
            Dim betTypes() As String = Nothing
            Dim oddsArr() As String = Nothing
            Dim stakes() As String = Nothing
            Dim reasons() As String = Nothing
            Dim tickOffsets() As Integer = Nothing
            Dim stopLosses() As Integer = Nothing
            Dim stopLossOdds() As Decimal = Nothing
            Dim fillKillDelays() As Decimal = Nothing
            Dim inPlays() As Byte = Nothing
            Dim placeMarketNum As Byte
            Dim backDlgValid As Boolean
            Dim gapMultiCheck As Decimal
            Dim inPlay As Byte

            ' A value of 2 doubles the count in the outlay check.
            If Me.showPlaceMarketSelected Then placeMarketNum = 2 Else placeMarketNum = 1
            ' Starts True so that unverified placements go straight through; only a No answer to
            ' the prompt below clears it.
            backDlgValid = True


            ' The checks run in order and each later one overwrites the earlier, so if several
            ' boxes are ticked the last ticked one in this list decides the value.
            inPlay = 0
            If Me.keepInPlayCheckbox.Checked Then inPlay = 1
            If Me.spInPlayCheckBox.Checked Then inPlay = 2
            If Me.keepTickOffsetInPlayCB.Checked Then inPlay = 4
            If Me.keepTickOffsetSPCB.Checked Then inPlay = 5

            ' Counts up on every call, including calls where the user declines the prompt or the
            ' bets manager path is taken.
            fieldBetId += 1
            ' Stake times runner count times placeMarketNum; for example a stake of 2 on an
            ' 8-runner market with the place market shown gives 2 × 8 × 2 = 32.
            gapMultiCheck = getVal(Me.stakeInput.Text) * Me.marketDetails.runners.Length * placeMarketNum
            ' Bets go straight to multiBet when the new bets manager setting is off, when no
            ' verification is asked for, or when the interface type is 1; otherwise they are
            ' queued in the bets manager.
            If (Not My.Settings.useNewBetsManager) Or (Not verifyBetsChecked) Or (betfairInterfaceType = 1) Then
                If verifyBetsChecked Then
                    ' The prompt always quotes the odds and stake text boxes, even when odds1 and
                    ' stake1 were passed in.
                    If MsgBox("Odds " + backOddsInput.Text + ", stake " + currencySymbol + stakeInput.Text + " (Liability: " + currencySymbol + Format(gapMultiCheck, "0.00") + ")" + ControlChars.Lf + "Place bets?", MsgBoxStyle.YesNo Or MsgBoxStyle.SystemModal, "Back the field") <> MsgBoxResult.Yes Then
                        backDlgValid = False
                    End If
                End If
                If backDlgValid Then
                    Me.refreshBetsActive = True
                    If betfairInterfaceType = 0 Then
                        ' The loop makes a single pass. fieldNum starts at 0, so the arrays are
                        ' filled from index 1 and multiBet is called once.
                        For i = 1 To 1
                            fieldNum = 0
                            For j As Integer = 0 To Me.BetsData.Rows.Count - 1
                                ' Only BetsData rows of the current market are used, and rows
                                ' whose selection text contains "(NR)" are skipped.
                                If (Me.BetsData.Rows(j).Item("MarketId") = Me.currentMarketId) And InStr(Me.BetsData.Rows(j).Item("Selection").ToString, "(NR)") = 0 Then
                                    fieldNum += 1

                                    ' Every array grows by one per selection, so after three
                                    ' selections each has length 4, with selection data in indexes
                                    ' 1 to 3; reasons is filled one index lower, at 0 to 2.
                                    ReDim Preserve marketIds(fieldNum)
                                    ReDim Preserve subMarkets(fieldNum)
                                    ReDim Preserve selectionsIds(fieldNum)
                                    ReDim Preserve selectionNames(fieldNum)
                                    ReDim Preserve betTypes(fieldNum)
                                    ReDim Preserve oddsArr(fieldNum)
                                    ReDim Preserve stakes(fieldNum)
                                    ReDim Preserve reasons(fieldNum)
                                    ReDim Preserve tickOffsets(fieldNum)
                                    ReDim Preserve stopLosses(fieldNum)
                                    ReDim Preserve stopLossOdds(fieldNum)
                                    ReDim Preserve fillKillDelays(fieldNum)
                                    ReDim Preserve inPlays(fieldNum)
                                    If Not comFunction Then
                                        reasons(fieldNum - 1) = "Back field clicked"
                                    Else
                                        reasons(fieldNum - 1) = "COM backField()"
                                    End If
                                    If Me.cancelAfterMatchCheckBox.Checked Then reasons(fieldNum - 1) += ", cancel after matched"
                                    ' The reason text lists each risk option only when its enable
                                    ' box is ticked and its value is nonzero, so the log shows
                                    ' which settings went with the bet.
                                    If (Me.fieldBetEnableTickOffset.Checked And Me.tickOffset.Value <> 0) Then reasons(fieldNum - 1) += ", tick offset:" + Me.tickOffset.Value.ToString
                                    If (Me.fieldBetEnableStopLoss.Checked And Me.stopLossOptionsPanel.stopLoss <> 0) Then reasons(fieldNum - 1) += ", stop loss:" + Me.stopLossOptionsPanel.stopLoss.ToString
                                    ' Stop-loss odds are named in the reason only when the stop
                                    ' loss in ticks is zero.
                                    If (Me.fieldBetEnableStopLoss.Checked And Me.stopLossOptionsPanel.stopLoss = 0 And Me.stopLossOptionsPanel.stopLossOdds <> 0) Then reasons(fieldNum - 1) += ", stop loss odds:" + Me.stopLossOptionsPanel.stopLossOdds.ToString
                                    If (Me.fieldBetEnableFillOrKill.Checked And Me.fillKillCheckBox.Checked) Then reasons(fieldNum - 1) += ", fill or kill:" + Me.fillKillDelay.Value.ToString() + " sec(s)"

                                    marketIds(fieldNum) = Me.currentMarketId
                                    subMarkets(fieldNum) = Me.BetsData.Rows(j).Item("SubMarket")
                                    selectionsIds(fieldNum) = Me.BetsData.Rows(j).Item("SelectionId")
                                    selectionNames(fieldNum) = Me.BetsData.Rows(j).Item("Selection")
                                    betTypes(fieldNum) = "B"
                                    ' An odds1 of 0 is the signal to read odds and stake from the
                                    ' text boxes; getVal parses them and the value is stored as
                                    ' text in the string arrays.
                                    If odds1 = 0 Then
                                        oddsArr(fieldNum) = getVal(backOddsInput.Text)
                                        stakes(fieldNum) = getVal(stakeInput.Text)
                                    Else
                                        oddsArr(fieldNum) = odds1
                                        stakes(fieldNum) = stake1
                                    End If
                                    tickOffsets(fieldNum) = Me.tickOffset.Value
                                    stopLosses(fieldNum) = Me.stopLossOptionsPanel.stopLoss
                                    stopLossOdds(fieldNum) = Me.stopLossOptionsPanel.stopLossOdds
                                    inPlays(fieldNum) = inPlay
                                    If Me.fillKillCheckBox.Checked Then
                                        fillKillDelays(fieldNum) = Me.fillKillDelay.Value
                                    Else
                                        ' A delay of -1 is stored when fill or kill is unticked;
                                        ' the whole array is still dropped below if its enable box
                                        ' is off.
                                        fillKillDelays(fieldNum) = -1
                                    End If
                                End If
                            Next
                            ' Risk arrays are cleared to Nothing when their enable box is off, and
                            ' also whenever odds1 was given, so explicit-price calls never carry
                            ' tick offset, stop loss or fill or kill settings.
                            If (Me.fieldBetEnableTickOffset.Checked = False Or odds1 <> 0) Then tickOffsets = Nothing
                            If (Me.fieldBetEnableStopLoss.Checked = False Or odds1 <> 0) Then
                                stopLosses = Nothing
                                stopLossOdds = Nothing
                            End If
                            If (Me.fieldBetEnableFillOrKill.Checked = False Or odds1 <> 0) Then fillKillDelays = Nothing
                            If odds1 = 0 Then
                                ' The last-action text is built from the text boxes here, and from
                                ' odds1 and stake1 in the other branch.
                                multiBet(reasons, marketIds, subMarkets, selectionsIds, selectionNames, betTypes, oddsArr, stakes, Nothing, inPlays, tickOffsets, stopLosses, stopLossOdds, fillKillDelays, Nothing, Nothing, "Last action: Backed field @ odds " + backOddsInput.Text + " for " + currencySymbol + stakeInput.Text, False, Nothing, Nothing, runInBackground)
                            Else
                                multiBet(reasons, marketIds, subMarkets, selectionsIds, selectionNames, betTypes, oddsArr, stakes, Nothing, inPlays, tickOffsets, stopLosses, stopLossOdds, fillKillDelays, Nothing, Nothing, "Last action: Backed field @ odds " + CStr(odds1) + " for " + currencySymbol + CStr(stake1), False, Nothing, Nothing, runInBackground)
                            End If
                        Next i
                    Else
                        'Web socket

                        For i = 0 To Me.marketDetails.runners.Length - 1
                            ' Only runners whose ladder flag is set are backed. This path always
                            ' uses the "Back field clicked" reason, whatever comFunction is.
                            ' An odds1 of 0 means odds and stake come from the text boxes.
                            If Me.ladderRunnerUpdated(i) = True Then
                                ' fieldNum still holds its default 0 here because the BetsData
                                ' branch was not taken.
                                fieldNum += 1

                                ReDim Preserve marketIds(fieldNum)
                                ReDim Preserve subMarkets(fieldNum)
                                ReDim Preserve selectionsIds(fieldNum)
                                ReDim Preserve selectionNames(fieldNum)
                                ReDim Preserve betTypes(fieldNum)
                                ReDim Preserve oddsArr(fieldNum)
                                ReDim Preserve stakes(fieldNum)
                                ReDim Preserve reasons(fieldNum)
                                ReDim Preserve tickOffsets(fieldNum)
                                ReDim Preserve stopLosses(fieldNum)
                                ReDim Preserve stopLossOdds(fieldNum)
                                ReDim Preserve fillKillDelays(fieldNum)
                                ReDim Preserve inPlays(fieldNum)
                                reasons(fieldNum - 1) = "Back field clicked"

                                marketIds(fieldNum) = Me.currentMarketId
                                ' The runner's handicap is used as the sub-market value.
                                subMarkets(fieldNum) = Me.marketDetails.runners(i).handicap
                                selectionsIds(fieldNum) = Me.marketDetails.runners(i).selectionId
                                selectionNames(fieldNum) = Me.marketDetails.runners(i).name
                                betTypes(fieldNum) = "B"
                                If odds1 = 0 Then
                                    oddsArr(fieldNum) = getVal(backOddsInput.Text)
                                    stakes(fieldNum) = getVal(stakeInput.Text)
                                Else
                                    oddsArr(fieldNum) = odds1
                                    stakes(fieldNum) = stake1
                                End If
                                tickOffsets(fieldNum) = Me.tickOffset.Value
                                stopLosses(fieldNum) = Me.stopLossOptionsPanel.stopLoss
                                stopLossOdds(fieldNum) = Me.stopLossOptionsPanel.stopLossOdds
                                inPlays(fieldNum) = inPlay
                                If Me.fillKillCheckBox.Checked Then
                                    fillKillDelays(fieldNum) = Me.fillKillDelay.Value
                                Else
                                    fillKillDelays(fieldNum) = -1
                                End If
                            End If
                        Next i
                        ' Unlike the BetsData path, only the enable boxes decide here; odds1 does
                        ' not clear the risk arrays.
                        If Me.fieldBetEnableTickOffset.Checked = False Then tickOffsets = Nothing
                        If Me.fieldBetEnableStopLoss.Checked = False Then
                            stopLosses = Nothing
                            stopLossOdds = Nothing
                        End If
                        If Me.fieldBetEnableFillOrKill.Checked = False Then fillKillDelays = Nothing
                        ' The last-action text always quotes the text boxes, even when odds1 and
                        ' stake1 supplied the bet.
                        multiBet(reasons, marketIds, subMarkets, selectionsIds, selectionNames, betTypes, oddsArr, stakes, Nothing, inPlays, tickOffsets, stopLosses, stopLossOdds, fillKillDelays, Nothing, Nothing, "Last action: Backed field @ odds " + backOddsInput.Text + " for " + currencySymbol + stakeInput.Text, False, Nothing, Nothing, runInBackground)
                    End If
                End If
            Else
                ' ReDim without Preserve resizes the three arrays to one slot per runner and
                ' clears their contents.
                ReDim Me.futurePosition(Me.marketDetails.runners.Length - 1)
                ReDim Me.futureIfWin(Me.marketDetails.runners.Length - 1)
                ReDim Me.futureIfLose(Me.marketDetails.runners.Length - 1)
                ' The panel is shown first, if hidden, so the queued bets are visible for the user
                ' to confirm.
                If Me.betsManagerDisplayed = False Then Me.toggleBetsManagerDisplayed()
                If Me.keepInPlayCheckbox.Checked Then inPlay = 1
                If Me.spInPlayCheckBox.Checked Then inPlay = 2
                ' On this path the two tick-offset boxes give 3 and 4, and as above the last
                ' ticked box wins.
                If Me.keepTickOffsetInPlayCB.Checked Then inPlay = 3
                If Me.keepTickOffsetSPCB.Checked Then inPlay = 4
                Dim addBet As Boolean
                For i = 0 To Me.marketDetails.runners.Length - 1
                    If betfairInterfaceType = 0 Then
                        addBet = False
                        For j As Integer = 0 To Me.BetsData.Rows.Count - 1
                            ' On the BetsData interface a runner is queued only if some row's
                            ' Selection text equals its name exactly; on other interfaces every
                            ' runner is queued.
                            If Me.BetsData.Rows(j).Item("Selection").ToString = Me.marketDetails.runners(i).name Then
                                addBet = True
                                Exit For
                            End If
                        Next
                    Else
                        addBet = True
                    End If

                    If addBet Then
                        ' The runner index i is passed as the third argument; on a line market
                        ' tick offset and stop loss are passed as False whatever their boxes say.
                        Me.betsManagerPanel.addNewBet(Me.marketDetails.runners(i).selectionId, Me.marketDetails.runners(i).handicap, i, "B", getVal(Me.backOddsInput.Text), getVal(Me.stakeInput.Text), False, False, inPlay, True, Me.fieldBetEnableTickOffset.Checked And (lineMarket = False), Me.fieldBetEnableStopLoss.Checked And (lineMarket = False), Me.fieldBetEnableFillOrKill.Checked, True)
                    End If
                Next
                ' Place bets are queued only on the BetsData interface and only when the place
                ' market is shown.
                If Me.showPlaceMarketSelected And betfairInterfaceType = 0 Then
                    For i = 0 To Me.placeMarketDetails.runners.Length - 1
                        addBet = False
                        For j As Integer = 0 To Me.BetsData.Rows.Count - 1
                            ' The row match uses the win market runner's name at the same index
                            ' with " (place)" appended.
                            If Me.BetsData.Rows(j).Item("Selection").ToString = Me.marketDetails.runners(i).name + " (place)" Then
                                addBet = True
                                Exit For
                            End If
                        Next

                        If addBet Then
                            ' The selection id comes from the place market, while the handicap
                            ' comes from the win market runner at the same index; tick offset and
                            ' stop loss here follow their boxes without the line-market check.
                            Me.betsManagerPanel.addNewBet(Me.placeMarketDetails.runners(i).selectionId, Me.marketDetails.runners(i).handicap, i, "B", getVal(Me.backOddsInput.Text), getVal(Me.stakeInput.Text), True, False, inPlay, True, Me.fieldBetEnableTickOffset.Checked, Me.fieldBetEnableStopLoss.Checked, Me.fieldBetEnableFillOrKill.Checked, True)
                        End If
                    Next
                End If
                ' This call, with zero selection, zero odds and stake and an empty bet type, is
                ' made after the runner bets on every bets manager path in this file.
                Me.betsManagerPanel.addNewBet(0, 0, 0, "", 0, 0, False, False, 0, False, True, True, True, False)
                Me.betsManagerPanel.focusTopNewBet()
            End If
        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Closes every position by sending, for each BetsData row with a nonzero level-profit stake, a
    ''' bet at that row's level-profit odds and bet type; alt switches to the alternative
    ''' level-profit columns, and disableVerify forces direct placement.
    ''' </summary>
    Public Sub placeMultiGreenUpBets(ByVal alt As Boolean, Optional ByVal disableVerify As Boolean = False, Optional ByVal callBack As PlaceBets.multiBetCallBackDeleg = Nothing)
        'Place a multiple set of bets, closing all open positions
        'alt: parameter to determine whether to use alt green up bet or not
        'disable verify: disable verifying bets
        Try
            Dim sz As Decimal
            Dim odds As Decimal
            Dim marketIds() As String = Nothing
            Dim subMarkets() As String = Nothing
            Dim selectionsIds() As String = Nothing
            Dim selectionNames() As String = Nothing
            Dim betTypes() As String = Nothing
            Dim oddsArr() As String = Nothing
            Dim stakes() As String = Nothing
            Dim reasons() As String = Nothing
            Dim locations() As String = Nothing
            Dim tickOffsets() As Integer = Nothing
            Dim stopLosses() As Integer = Nothing
            Dim stopLossOdds() As Decimal = Nothing
            Dim fillKillDelays() As Decimal = Nothing

            ' With the place market shown nothing is placed or queued.
            If Me.showPlaceMarketSelected Then Exit Sub
            sz = 0 : odds = 0
            ' Bets go straight to multiBet when verification is unticked or disableVerify is set;
            ' otherwise they are queued in the bets manager.
            If Me.verifyBetsCheckBox.Checked = False Or disableVerify Then
                Me.refreshBetsActive = True
                Dim fieldNum As Integer = 0
                For j As Integer = 0 To Me.BetsData.Rows.Count - 1
                    If alt = False Then
                        sz = getVal(Me.BetsData.Rows(j).Item("LevelProfitStake").ToString)
                        odds = getVal(Me.BetsData.Rows(j).Item("LevelProfitOdds").ToString)
                    Else
                        sz = getVal(Me.BetsData.Rows(j).Item("AltLevelProfitStake").ToString)
                        odds = getVal(Me.BetsData.Rows(j).Item("AltLevelProfitOdds").ToString)
                    End If
                    ' A zero stake means the row has nothing to close, so it adds no entry.
                    If sz <> 0 Then
                        fieldNum += 1

                        ReDim Preserve marketIds(fieldNum)
                        ReDim Preserve subMarkets(fieldNum)
                        ReDim Preserve selectionsIds(fieldNum)
                        ReDim Preserve selectionNames(fieldNum)
                        ReDim Preserve betTypes(fieldNum)
                        ReDim Preserve oddsArr(fieldNum)
                        ReDim Preserve stakes(fieldNum)
                        ReDim Preserve reasons(fieldNum)
                        ReDim Preserve tickOffsets(fieldNum)
                        ReDim Preserve stopLosses(fieldNum)
                        ReDim Preserve stopLossOdds(fieldNum)
                        ReDim Preserve fillKillDelays(fieldNum)
                        ' locations is one element shorter than the other arrays, so it is indexed
                        ' from 0 like reasons.
                        ReDim Preserve locations(fieldNum - 1)
                        If alt = False Then
                            reasons(fieldNum - 1) = "Close positions clicked"
                        Else
                            reasons(fieldNum - 1) = "Alt close positions clicked"
                        End If
                        marketIds(fieldNum) = Me.currentMarketId
                        subMarkets(fieldNum) = Me.BetsData.Rows(j).Item("SubMarket").ToString
                        selectionsIds(fieldNum) = Me.BetsData.Rows(j).Item("SelectionId").ToString
                        selectionNames(fieldNum) = Me.BetsData.Rows(j).Item("Selection").ToString
                        If alt = False Then
                            betTypes(fieldNum) = Me.BetsData.Rows(j).Item("LevelProfitBetType").ToString
                        Else
                            betTypes(fieldNum) = Me.BetsData.Rows(j).Item("AltLevelProfitBetType").ToString
                        End If
                        oddsArr(fieldNum) = odds
                        stakes(fieldNum) = sz
                        tickOffsets(fieldNum) = 0
                        stopLosses(fieldNum) = 0
                        stopLossOdds(fieldNum) = 0
                        fillKillDelays(fieldNum) = -1
                        ' Each location holds the bet's 1-based position as text; the third bet
                        ' stores "3" at index 2.
                        locations(fieldNum - 1) = fieldNum.ToString
                    End If
                Next
                ' Close-out bets are never sent with tick offset, stop loss or fill or kill
                ' settings, whatever was filled in above.
                tickOffsets = Nothing
                stopLosses = Nothing
                stopLossOdds = Nothing
                fillKillDelays = Nothing
                ' multiBet is skipped when no row had a stake, and the caller's callBack is passed
                ' through to it.
                If fieldNum > 0 Then multiBet(reasons, marketIds, subMarkets, selectionsIds, selectionNames, betTypes, oddsArr, stakes, Nothing, Nothing, tickOffsets, stopLosses, stopLossOdds, fillKillDelays, Nothing, Nothing, "Last action: Closed all positions", True, Nothing, locations, True, False, callBack)
            Else
                ' ReDim without Preserve resizes the three arrays to one slot per runner and
                ' clears their contents.
                ReDim Me.futurePosition(Me.marketDetails.runners.Length - 1)
                ReDim Me.futureIfWin(Me.marketDetails.runners.Length - 1)
                ReDim Me.futureIfLose(Me.marketDetails.runners.Length - 1)
                Dim inplay As Byte
                inplay = 0
                Dim kay As Boolean
                kay = False
                ' Only the keep in-play and SP in-play boxes are read here, so inplay is 0, 1 or
                ' 2, with SP winning if both are ticked.
                If Me.keepInPlayCheckbox.Checked Then inplay = 1
                If Me.spInPlayCheckBox.Checked Then inplay = 2
                ' This first pass only finds out whether any row has a stake, so the panel is
                ' shown and focused only when there is something to close.
                For j As Integer = 0 To Me.BetsData.Rows.Count - 1
                    If alt = False Then
                        sz = getVal(Me.BetsData.Rows(j).Item("LevelProfitStake").ToString)
                        If sz <> 0 Then kay = True
                    Else
                        sz = getVal(Me.BetsData.Rows(j).Item("AltLevelProfitStake").ToString)
                        If sz <> 0 Then kay = True
                    End If
                Next
                If Me.betsManagerDisplayed = False And kay Then Me.toggleBetsManagerDisplayed()
                For j As Integer = 0 To Me.BetsData.Rows.Count - 1
                    If alt = False Then
                        sz = getVal(Me.BetsData.Rows(j).Item("LevelProfitStake").ToString)
                        ' The row index j is passed as the third argument, and odds and stake are
                        ' parsed again from the row's level-profit columns.
                        If sz <> 0 Then Me.betsManagerPanel.addNewBet(Me.BetsData.Rows(j).Item("SelectionId").ToString, Me.BetsData.Rows(j).Item("SubMarket").ToString, j, Me.BetsData.Rows(j).Item("LevelProfitBetType").ToString, getVal(Me.BetsData.Rows(j).Item("LevelProfitOdds").ToString), getVal(Me.BetsData.Rows(j).Item("LevelProfitStake").ToString), False, False, inplay, True, False, False, False, True)
                    Else
                        sz = getVal(Me.BetsData.Rows(j).Item("AltLevelProfitStake").ToString)
                        If sz <> 0 Then Me.betsManagerPanel.addNewBet(Me.BetsData.Rows(j).Item("SelectionId").ToString, Me.BetsData.Rows(j).Item("SubMarket").ToString, j, Me.BetsData.Rows(j).Item("AltLevelProfitBetType").ToString, getVal(Me.BetsData.Rows(j).Item("AltLevelProfitOdds").ToString), getVal(Me.BetsData.Rows(j).Item("AltLevelProfitStake").ToString), False, False, inplay, True, False, False, False, True)
                    End If
                Next
                ' This zero-valued call is made even when no row had a stake.
                Me.betsManagerPanel.addNewBet(0, 0, 0, "", 0, 0, False, False, 0, False, True, True, True, False)
                ' Focus moves only when at least one close-out bet was queued.
                If kay Then
                    Me.betsManagerPanel.focusTopNewBet()
                End If

            End If

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Starts the hedge on a new thread so the caller returns at once; as a background thread it
    ''' does not keep the process alive on exit.
    ''' </summary>
    Public Sub placeLadderHedgeAllBets()
        Try
            ' Any failure to create or start the thread is swallowed, and then nothing is hedged.
            Dim placeBetsThread As New Thread(AddressOf placeLadderHedgeAllBetsThread)
            placeBetsThread.IsBackground = True
            placeBetsThread.Start()
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Builds one bet per green-up entry with a nonzero stake, using the entry's own selection, bet
    ''' type, odds and stake, and sends them all in one multiBet call from this worker thread.
    ''' </summary>
    Private Sub placeLadderHedgeAllBetsThread()
        'Place all bets to hedge a ladder
        Try
            Dim i As Integer
            Dim marketIds() As String = Nothing
            Dim subMarkets() As String = Nothing
            Dim selectionsIds() As String = Nothing
            Dim selectionNames() As String = Nothing
            Dim betTypes() As String = Nothing
            Dim oddsArr() As String = Nothing
            Dim stakes() As String = Nothing
            Dim reasons() As String = Nothing
            Dim tickOffsets() As Integer = Nothing
            Dim stopLosses() As Integer = Nothing
            Dim stopLossOdds() As Decimal = Nothing
            Dim fillKillDelays() As Decimal = Nothing
            Dim profitAndLossLocal As GreenUpBet
            Me.refreshBetsActive = True
            i = 0
            ' The green-up entries are read only while holding profitAndLossSync, so code that
            ' changes them under the same lock cannot do so during the copy.
            SyncLock Me.refreshBetsObj.profitAndLossSync
                For Each kvp As DictionaryEntry In Me.refreshBetsObj.greenUpBets
                    ' Each dictionary value is converted to a GreenUpBet; a value of another type
                    ' raises an exception that the outer Catch swallows, and no bets are sent.
                    profitAndLossLocal = kvp.Value
                    If profitAndLossLocal.stake <> 0 Then
                        i += 1

                        ReDim Preserve marketIds(i)
                        ReDim Preserve subMarkets(i)
                        ReDim Preserve selectionsIds(i)
                        ReDim Preserve selectionNames(i)
                        ReDim Preserve betTypes(i)
                        ReDim Preserve oddsArr(i)
                        ReDim Preserve stakes(i)
                        ReDim Preserve reasons(i)
                        ReDim Preserve tickOffsets(i)
                        ReDim Preserve stopLosses(i)
                        ReDim Preserve stopLossOdds(i)
                        ReDim Preserve fillKillDelays(i)
                        ' reasons is filled one index below the other arrays, as in the other
                        ' methods here.
                        reasons(i - 1) = "Hedge all ladder bets clicked"
                        marketIds(i) = Me.currentMarketId
                        subMarkets(i) = profitAndLossLocal.handicap
                        selectionsIds(i) = profitAndLossLocal.selecId
                        selectionNames(i) = profitAndLossLocal.selecName
                        betTypes(i) = profitAndLossLocal.betType
                        oddsArr(i) = profitAndLossLocal.odds
                        stakes(i) = profitAndLossLocal.stake
                        tickOffsets(i) = 0
                        stopLosses(i) = 0
                        stopLossOdds(i) = 0
                        fillKillDelays(i) = -1
                    End If
                Next
            End SyncLock
            ' Hedge bets are never sent with tick offset, stop loss or fill or kill settings.
            tickOffsets = Nothing
            stopLosses = Nothing
            stopLossOdds = Nothing
            fillKillDelays = Nothing
            ' multiBet runs after the lock is released, and only when at least one entry had a
            ' stake.
            If i > 0 Then multiBet(reasons, marketIds, subMarkets, selectionsIds, selectionNames, betTypes, oddsArr, stakes, Nothing, Nothing, tickOffsets, stopLosses, stopLossOdds, fillKillDelays, Nothing, Nothing, "Last action: Closed all positions", True, Nothing, Nothing, True)

        Catch ex As Exception

        End Try

    End Sub

End Class
