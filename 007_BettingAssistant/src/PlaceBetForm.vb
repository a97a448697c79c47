''' <summary>
''' Dialog for entering the odds and stake of one back ("B") or lay ("L") bet on the row selecId of
''' currentTab. As either value changes, it shows the resulting profit, liability or payout and
''' feeds a what-if position to the tab's grid. The caller sets currentTab, selecId, betType and
''' inPlay and calls setBetParams before showing the form. Load then picks the staking mode,
''' quick-stake amounts and visible options, and Activated and Closed set and clear the application
''' keyboard flags. Odds edits pass through oddsInput_ValueChanged, which sets the step size for the
''' price band, then through updateProfitLabel, which can rewrite a lay stake from requiredLiab.
''' Button2 forwards betParams plus the form's odds, stake and keep/SP flags to
''' currentTab.backLaySelectionVerified; Button3 closes without placing.
''' </summary>
Public Class PlaceBetForm

    ''' <summary>
    ''' Odds value at the end of the last ValueChanged pass, after any snap; a downward step across
    ''' a band edge is recognised by comparing the new value with this one.
    ''' </summary>
    Dim oldValue As Decimal
    ''' <summary>
    ''' Load reads this tab's market flags without a null check, so it must be assigned before the
    ''' form is shown.
    ''' </summary>
    Public currentTab As betfairTabPage
    ''' <summary>
    ''' Starts False, so the first left click on a quick-stake button replaces the stake or target;
    ''' once it is True (after that click or Button1), later clicks add to the current amount.
    ''' </summary>
    Dim cleared As Boolean
    ''' <summary>
    ''' Passed to calcFuturePosition and used by Button4 as a row index into currentTab.BetsData.
    ''' </summary>
    Public selecId As Integer
    ''' <summary>
    ''' Compared against "B" and "L" only; branches test one of these exact uppercase strings and
    ''' send anything else down the other path.
    ''' </summary>
    Public betType As String
    ''' <summary>
    ''' For lay bets in liability or payout mode, the target amount from which updateProfitLabel
    ''' derives the stake; in fixed mode stakeInput_TextChanged keeps it equal to the stake, so
    ''' switching to another mode keeps the current stake as the target.
    ''' </summary>
    Dim requiredLiab As Decimal
    ''' <summary>
    ''' Current staking mode, compared with arbManager.stakingModeConst values; Load forces 0 for
    ''' back bets, and the radio buttons change it for lay bets.
    ''' </summary>
    Dim sMode As Byte
    ''' <summary>
    ''' When True, updateSPOptions hides the keep/SP group unless the allowKeepBetsPlacedInPlay
    ''' setting is on.
    ''' </summary>
    Public inPlay As Boolean

    ''' <summary>
    ''' Bet settings captured by setBetParams and forwarded unchanged by Button2; apart from these,
    ''' the form itself supplies only the odds, stake and keep/SP/limit flags.
    ''' </summary>
    Public Structure betParamsStruc
        Public id As Integer
        Public desc As String
        Public bidType As String
        Public ignoreMaxLiability As Boolean
        Public closeTrade As Boolean
        Public tickTrade As Boolean
        Public selectionId As Integer
        Public cancelSelecId As String
        Public customTickOffset As Integer
        Public customTOPerc As Boolean
        Public customAutoLevel As Boolean
        Public customOffsetOdds As Decimal
        Public customFillKill As Decimal
        Public customFillKillAPI As Boolean
        Public customStopLoss As Integer
        Public customStopLossSliding As Boolean
        Public customSLPerc As Boolean
        Public customSLAutoLevel As Boolean
        Public customStopLossOdds As Decimal
        Public customFillLiab As Boolean
        Public customCalcLiabAPI As Boolean
        Public silent As Boolean
        Public customBetPersistence As Integer
        Public callBack As BetCallBack
        Public token As String
        Public resubmitOnSuspended As Boolean
        Public runInBackground As Boolean
        Public mirrorBet As Boolean
    End Structure
    ''' <summary>
    ''' If setBetParams is never called, Button2 forwards the default field values (zeros, False,
    ''' Nothing).
    ''' </summary>
    Private betParams As betParamsStruc

    ''' <summary>
    ''' Shared by all instances: Load adds one and the Closed handler subtracts one, so it counts
    ''' forms that are currently open.
    ''' </summary>
    Public Shared instanceCount As Integer

    ''' <summary>
    ''' Copies each argument into betParams without checks and must run before Button2 is clicked.
    ''' The parameter order differs from the field order around silent, customBetPersistence and
    ''' customCalcLiabAPI, so callers must follow this signature.
    ''' </summary>
    Public Sub setBetParams(id As Integer, desc As String, bidType As String, ignoreMaxLiability As Boolean, closeTrade As Boolean, tickTrade As Boolean, selectionId As Integer, cancelSelecId As String, customTickOffset As Integer, customTOPerc As Boolean, customAutoLevel As Boolean, customOffsetOdds As Decimal, customFillKill As Decimal, customFillKillAPI As Boolean, customStopLoss As Integer, customStopLossSliding As Boolean, customSLPerc As Boolean, customSLAutoLevel As Boolean, customStopLossOdds As Decimal, customFillLiab As Boolean, silent As Boolean, customBetPersistence As Integer, customCalcLiabAPI As Boolean, callBack As BetCallBack, token As String, resubmitOnSuspended As Boolean, runInBackground As Boolean, mirrorBet As Boolean)
        betParams.id = id
        betParams.desc = desc
        betParams.bidType = bidType
        betParams.ignoreMaxLiability = ignoreMaxLiability
        betParams.closeTrade = closeTrade
        betParams.tickTrade = tickTrade
        betParams.selectionId = selectionId
        betParams.cancelSelecId = cancelSelecId
        betParams.customTickOffset = customTickOffset
        betParams.customTOPerc = customTOPerc
        betParams.customAutoLevel = customAutoLevel
        betParams.customOffsetOdds = customOffsetOdds
        betParams.customFillKill = customFillKill
        betParams.customFillKillAPI = customFillKillAPI
        betParams.customStopLoss = customStopLoss
        betParams.customStopLossSliding = customStopLossSliding
        betParams.customSLPerc = customSLPerc
        betParams.customSLAutoLevel = customSLAutoLevel
        betParams.customStopLossOdds = customStopLossOdds
        betParams.customFillLiab = customFillLiab
        betParams.silent = silent
        betParams.customBetPersistence = customBetPersistence
        betParams.customCalcLiabAPI = customCalcLiabAPI
        betParams.callBack = callBack
        betParams.token = token
        betParams.resubmitOnSuspended = resubmitOnSuspended
        betParams.runInBackground = runInBackground
        betParams.mirrorBet = mirrorBet
    End Sub

    ''' <summary>
    ''' Recomputes the result display from oddsInput and stakeInput. With oddsChanged True, a lay
    ''' bet in liability or payout mode first rewrites stakeInput from requiredLiab. That write
    ''' raises stakeInput_TextChanged, which calls back here with False, so the chain stops after
    ''' one round.
    ''' </summary>
    Private Sub updateProfitLabel(oddsChanged As Boolean)
        Dim profit, returns As Decimal
        Dim oddsVal As Decimal


        oddsVal = oddsInput.Value

        ' With no tab assigned, nothing is recalculated and the labels keep their old text.
        If Not IsNothing(currentTab) Then
            If currentTab.binaryMarket = False Then
                ' Fixed mode leaves the stake alone; the other two modes treat requiredLiab as the
                ' target and solve for the stake at the new odds.
                If oddsChanged And betType = "L" Then
                    Select Case sMode
                        Case arbManager.stakingModeConst.staking_mode_fixed
                        Case arbManager.stakingModeConst.staking_mode_liability
                            ' Example: liability 50 at odds 3.5 gives 50 / 2.5 = 20.00. Odds of 1
                            ' would divide by zero and odds of 0 are unusable, so the stake is
                            ' blanked instead.
                            If oddsVal <> 0 And oddsVal <> 1 Then
                                stakeInput.Text = Math.Round(requiredLiab / (oddsVal - 1), 2)
                            Else
                                stakeInput.Text = ""
                            End If
                        Case arbManager.stakingModeConst.staking_mode_payout
                            ' Example: payout 100 at odds 4 gives a stake of 25.00; zero odds
                            ' blank the stake.
                            If oddsVal <> 0 Then
                                stakeInput.Text = Math.Round(requiredLiab / oddsVal, 2)
                            Else
                                stakeInput.Text = ""
                            End If
                    End Select
                End If

                ' Example: stake 20 at odds 3.5 gives profit 50 and returns 70; for a lay bet the
                ' same 50 is the liability.
                profit = getVal(stakeInput.Text) * (oddsVal - 1)
                returns = profit + getVal(stakeInput.Text)

                ' Zero odds or a zero or empty stake show 0.00, which also hides the negative
                ' profit that odds below 1 would produce.
                If oddsVal = 0 Or getVal(stakeInput.Text) = 0 Then
                    profit = 0
                    returns = 0
                End If

                ' The payout figure is shown only for lay bets in payout mode; every other case
                ' shows profit or liability.
                If sMode <> arbManager.stakingModeConst.staking_mode_payout Or betType = "B" Then
                    profitLabel.Text = "Profit/Liability: " & Format(profit, "0.00")
                Else
                    profitLabel.Text = "Payout: " & Format(returns, "0.00")
                End If
            Else
                ' Binary prices run on a 0–100 scale with the stake taken per point. Example:
                ' back, stake 2 at price 40 shows 80 in black at 0 and -120 in red at 100; lay
                ' swaps the signs and colours.
                If betType = "B" Then
                    CloseProfit0.Text = currencySymbol & FormatNumber(getVal(stakeInput.Text) * oddsVal)
                    CloseProfit0.ForeColor = Color.Black
                    CloseProfit100.Text = currencySymbol & "-" & FormatNumber((getVal(stakeInput.Text) * (100 - oddsVal)))
                    CloseProfit100.ForeColor = Color.Red
                Else
                    CloseProfit0.Text = currencySymbol & "-" & FormatNumber(getVal(stakeInput.Text) * oddsVal)
                    CloseProfit0.ForeColor = Color.Red
                    CloseProfit100.Text = currencySymbol & FormatNumber((getVal(stakeInput.Text) * (100 - oddsVal)))
                    CloseProfit100.ForeColor = Color.Black
                End If
            End If

        End If
    End Sub

    ''' <summary>
    ''' Runs on the control's text event. A zero or non-numeric entry (Val returns 0) shows a zero
    ''' label directly; any exception in this handler is swallowed and leaves the display as it was.
    ''' </summary>
    Private Sub oddsInput_textBoxChanged() Handles oddsInput.textBoxChanged
        'update the label if it's a valid number
        Try
            If Val(oddsInput.textValue) = 0 Then
                profitLabel.Text = "Profit/Liability: 0.00"
            Else
                updateProfitLabel(True)
            End If
            'updatePrices
            If Not IsNothing(currentTab) Then

                ' The preview uses oddsInput.Value here, while the stake comes from the raw text.
                currentTab.calcFuturePosition(selecId, betType, getVal(stakeInput.Text), oddsInput.Value, False)
                currentTab.gridInterface.refreshCells()
            End If
        Catch ex As Exception

        End Try


    End Sub

    ''' <summary>
    ''' Sets the spinner step for the price band, snaps a downward step that crosses a band edge,
    ''' records oldValue, then refreshes the profit display and the grid preview. Unlike the text
    ''' handler, this one has no Try block.
    ''' </summary>
    Private Sub oddsInput_ValueChanged(sender As Object, e As EventArgs) Handles oddsInput.ValueChanged
        Dim val As Decimal

        If Not IsNothing(currentTab) Then

            If currentTab.binaryMarket = False Then

                If currentTab.asianMarket = False And currentTab.lineMarket = False Then

                    Select Case 1

                        ' Step table by price band. Example: at 2.50 the step is 0.02, so an up
                        ' click gives 2.52; at 15 it is 0.5. Values between bands, such as 1.995
                        ' or 49, keep the previous increment.
                        Case 1

                            val = oddsInput.Value

                            If val >= 1 And val <= 1.99D Then
                                oddsInput.Increment = 0.01D
                            ElseIf val >= 2 And val <= 2.98D Then
                                oddsInput.Increment = 0.02D
                            ElseIf val >= 3 And val <= 3.95D Then
                                oddsInput.Increment = 0.05D
                            ElseIf val >= 4 And val <= 5.9D Then
                                oddsInput.Increment = 0.1D
                            ElseIf val >= 6 And val <= 9.8D Then
                                oddsInput.Increment = 0.2D
                            ElseIf val >= 10 And val <= 19.5D Then
                                oddsInput.Increment = 0.5D
                            ElseIf val >= 20 And val <= 29 Then
                                oddsInput.Increment = 1
                            ElseIf val >= 30 And val <= 48 Then
                                oddsInput.Increment = 2
                            ElseIf val >= 50 And val <= 95 Then
                                oddsInput.Increment = 5
                            ElseIf val >= 100 And val <= 1000 Then
                                oddsInput.Increment = 10
                            End If

                        Case 2, 3

                            val = oddsInput.Value

                            If val >= 1 And val <= 2.99D Then
                                oddsInput.Increment = 0.01D
                            ElseIf val >= 3 And val <= 3.95D Then
                                oddsInput.Increment = 0.05D
                            ElseIf val >= 4 And val <= 9.9D Then
                                oddsInput.Increment = 0.1D
                            ElseIf val >= 10 And val <= 19.5D Then
                                oddsInput.Increment = 0.5D
                            ElseIf val >= 20 And val <= 49 Then
                                oddsInput.Increment = 1
                            ElseIf val >= 50 And val <= 198 Then
                                oddsInput.Increment = 2
                            ElseIf val >= 200 And val <= 1000 Then
                                oddsInput.Increment = 5
                            End If
                    End Select
                Else
                    ' Asian markets step by 0.01 and line markets by the tab's own interval; if
                    ' both flags are set, the line interval wins because it is assigned last.
                    If currentTab.asianMarket = True Then
                        oddsInput.Increment = 0.01D
                    End If
                    If currentTab.lineMarket = True Then
                        oddsInput.Increment = currentTab.lineMarketInterval
                    End If
                End If
            Else
                'handelling binaryMarket
                oddsInput.Increment = 0.1D
            End If

            ' Asian, binary and line markets skip the snapping.
            If currentTab.binaryMarket = False And currentTab.asianMarket = False And currentTab.lineMarket = False Then

                Select Case 1

                    Case 1

                        ' A down click from a band's lower edge still uses that band's larger
                        ' step, which was set on the previous pass, so it overshoots below the top
                        ' of the lower band. oldValue identifies that case. Example: from 2.00
                        ' with step 0.02, a down click gives 1.98, which is moved to 1.99; from 10
                        ' with step 0.5, 9.5 becomes 9.8. A typed 1.98 that follows any other
                        ' previous value is left alone.
                        val = oddsInput.Value

                        If val = 1.98D Then
                            If oldValue = 2 Then
                                oddsInput.Value = 1.99D
                            End If
                        ElseIf val = 2.95D Then
                            If oldValue = 3 Then
                                oddsInput.Value = 2.98D
                            End If
                        ElseIf val = 3.9D Then
                            If oldValue = 4 Then
                                oddsInput.Value = 3.95D
                            End If
                        ElseIf val = 5.8D Then
                            If oldValue = 6 Then
                                oddsInput.Value = 5.9D
                            End If
                        ElseIf val = 9.5D Then
                            If oldValue = 10 Then
                                oddsInput.Value = 9.8D
                            End If
                        ElseIf val = 19 Then
                            If oldValue = 20 Then
                                oddsInput.Value = 19.5D
                            End If
                        ElseIf val = 28 Then
                            If oldValue = 30 Then
                                oddsInput.Value = 29
                            End If
                        ElseIf val = 45 Then
                            If oldValue = 50 Then
                                oddsInput.Value = 48
                            End If
                        ElseIf val = 90 Then
                            If oldValue = 100 Then
                                oddsInput.Value = 95
                            End If
                        End If

                    Case 2, 3

                        val = oddsInput.Value

                        If val = 2.95D Then
                            If oldValue = 3 Then
                                oddsInput.Value = 2.99D
                            End If
                        ElseIf val = 3.9D Then
                            If oldValue = 4 Then
                                oddsInput.Value = 3.95D
                            End If
                        ElseIf val = 9.5D Then
                            If oldValue = 10 Then
                                oddsInput.Value = 9.9D
                            End If
                        ElseIf val = 19 Then
                            If oldValue = 20 Then
                                oddsInput.Value = 19.5D
                            End If
                        ElseIf val = 48 Then
                            If oldValue = 50 Then
                                oddsInput.Value = 49
                            End If
                        ElseIf val = 195 Then
                            If oldValue = 200 Then
                                oddsInput.Value = 198
                            End If
                        End If
                End Select
            End If

            ' Recorded after snapping, so the next step is compared with the price actually shown.
            oldValue = oddsInput.Value

            ' True, so a lay liability or payout target re-solves the stake at the new odds before
            ' the preview below reads stakeInput.
            updateProfitLabel(True)

            currentTab.calcFuturePosition(selecId, betType, getVal(stakeInput.Text), oddsInput.Value, False)
            currentTab.gridInterface.refreshCells()

        End If
    End Sub

    ''' <summary>
    ''' Refreshes the display each time the form gains focus.
    ''' </summary>
    Private Sub PlaceBetForm_Activated(sender As Object, e As EventArgs) Handles Me.Activated
        'make focus on odds input for speed trading 
        updateProfitLabel(False)
        ' Both keyboard flags are set while this form is active; the Closed handler clears them
        ' both.
        ApplicationLevelKeyboardEvents.ignore = True
        ApplicationLevelKeyboardEvents.acceptCancelBetHotKeysWhenIgnore = True

        ' Selects all text in the odds box so that typing replaces it; when SP is checked, the
        ' stake box gets the selection instead.
        If Not SPCheckBox.Checked Then
            oddsInput.Select(0, oddsInput.Text.Length)
        Else
            stakeInput.Select(0, stakeInput.Text.Length)
        End If
    End Sub

    ''' <summary>
    ''' Called with False to avoid the stake-rewrite loop described at updateProfitLabel. The whole
    ''' body is inside Try, so a missing currentTab or a bad value is silently ignored.
    ''' </summary>
    Private Sub stakeInput_TextChanged(sender As Object, e As EventArgs) Handles stakeInput.TextChanged
        'updates the odds and profit/liab label as you type
        Try
            updateProfitLabel(False)
            'updatePrices
            currentTab.calcFuturePosition(selecId, betType, getVal(stakeInput.Text), getVal(oddsInput.textValue), False)

            ' Keeps the target in step with a typed stake. Example: with stake 10 at odds 3,
            ' selecting liability mode makes 10 the liability and changes the stake to 10 / (3 -
            ' 1) = 5.
            If sMode = arbManager.stakingModeConst.staking_mode_fixed Then
                requiredLiab = getVal(stakeInput.Text)
            End If

            ' In SP mode the place button is disabled below the session minimum. Back bets are
            ' checked against sessMinStake and lay bets against sessMinSPLayStake, because the lay
            ' amount is labelled Liability there; outside SP, updateSPOptions re-enables the
            ' button.
            If SPCheckBox.Checked Then
                'check to see if min stake allowed in APPSettings is exceeded

                If betType = "B" Then
                    If getVal(stakeInput.Text) < sessMinStake Then
                        Button2.Enabled = False
                    Else
                        Button2.Enabled = True
                    End If
                End If

                If betType = "L" Then
                    If getVal(stakeInput.Text) < sessMinSPLayStake Then
                        Button2.Enabled = False
                    Else
                        Button2.Enabled = True
                    End If
                End If

            End If
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' The position is saved on every close, but Load applies it only when rememberPlaceBetPosition
    ''' is set.
    ''' </summary>
    Private Sub PlaceBetForm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        My.Settings.updateBetFormX = Me.Left
        My.Settings.updateBetFormY = Me.Top
    End Sub


    ''' <summary>
    ''' Counts the instance, restores the position, fills the quick-stake buttons, and sets the
    ''' starting staking mode and the options that match the market type.
    ''' </summary>
    Private Sub PlaceBetForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim tempStakingMode As Integer
        ' Starts from the global stakingMode; line markets always start in mode 0.
        tempStakingMode = stakingMode
        instanceCount = instanceCount + 1

        If currentTab.lineMarket Then
            tempStakingMode = 0
        End If

        If My.Settings.rememberPlaceBetPosition Then
            Me.Left = My.Settings.updateBetFormX
            Me.Top = My.Settings.updateBetFormY
        End If

        ' A restored position that is off screen is replaced by the top-left corner, and that
        ' corner is also saved.
        If checkFormIsOnScreen(Me) = False Then
            My.Settings.updateBetFormX = 0
            My.Settings.updateBetFormY = 0
            Me.Location = New Point(0, 0)
        End If

        ' A stored value of 0 (never set) falls back to the built-in ladder of 5, 10, 20, 50, 100,
        ' 200, 500 and 1000.
        If My.Settings.AutoStake1 <> 0 Then
            Stake1.Text = My.Settings.AutoStake1.ToString
        Else
            Stake1.Text = "5"
        End If

        If My.Settings.AutoStake2 <> 0 Then
            Stake2.Text = My.Settings.AutoStake2.ToString
        Else
            Stake2.Text = "10"
        End If

        If My.Settings.AutoStake3 <> 0 Then
            Stake3.Text = My.Settings.AutoStake3.ToString
        Else
            Stake3.Text = "20"
        End If

        If My.Settings.AutoStake4 <> 0 Then
            Stake4.Text = My.Settings.AutoStake4.ToString
        Else
            Stake4.Text = "50"
        End If

        If My.Settings.AutoStake5 <> 0 Then
            Stake5.Text = My.Settings.AutoStake5.ToString
        Else
            Stake5.Text = "100"
        End If

        If My.Settings.AutoStake6 <> 0 Then
            Stake6.Text = My.Settings.AutoStake6.ToString
        Else
            Stake6.Text = "200"
        End If

        If My.Settings.AutoStake7 <> 0 Then
            Stake7.Text = My.Settings.AutoStake7.ToString
        Else
            Stake7.Text = "500"
        End If

        If My.Settings.AutoStake8 <> 0 Then
            Stake8.Text = My.Settings.AutoStake8.ToString
        Else
            Stake8.Text = "1000"
        End If

        ' For lay bets the target is computed from the current stake before the radio button is
        ' checked, because its CheckedChanged handler runs updateProfitLabel(True), which rebuilds
        ' the stake from requiredLiab. This order leaves the stake unchanged. Example: stake 10 at
        ' odds 4 gives a liability of 30 or a payout of 40.
        If betType = "L" Then

            Select Case tempStakingMode

                Case arbManager.stakingModeConst.staking_mode_fixed

                    requiredLiab = getVal(stakeInput.Text)
                    RadioButton1.Checked = True

                Case arbManager.stakingModeConst.staking_mode_liability
                    requiredLiab = (oddsInput.Value - 1) * getVal(stakeInput.Text)
                    RadioButton2.Checked = True
                    ' In the derived modes the stake box is read-only, since updateProfitLabel
                    ' writes it.
                    stakeInput.Enabled = False

                Case arbManager.stakingModeConst.staking_mode_payout
                    requiredLiab = oddsInput.Value * getVal(stakeInput.Text)
                    RadioButton3.Checked = True
                    stakeInput.Enabled = False
            End Select
        Else
            ' Back bets have no staking-mode choice.
            RadioButton1.Visible = False
            RadioButton2.Visible = False
            RadioButton3.Visible = False

        End If

        ' Assigned after the radio handlers have run, so this value is the one that stays; back
        ' bets are then forced to mode 0.
        sMode = CByte(tempStakingMode)

        If betType = "B" Then
            sMode = 0
        End If

        ' Lays out the controls for the initial SP state; the checks below then hide the SP and
        ' keep options the market does not offer.
        updateSPOptions()

        If Not currentTab.bspMarket Then
            KeepOffsetSP.Visible = False
            SPCheckBox.Visible = False
        End If

        If Not currentTab.keepBetMarket Then
            KeepBetInPlay.Visible = False
            KeepOffsetInPlay.Visible = False
        End If

        ' On line markets the odds box holds runs, and the profit label is hidden.
        If currentTab.lineMarket Then
            OddsLabel.Text = "Runs"
            profitLabel.Visible = False
        End If

    End Sub

    ''' <summary>
    ''' Rebuilds control visibility and labels for SP versus normal entry; Load, SPCheckBox and
    ''' LimitOddsCheckbox call it after their state changes.
    ''' </summary>
    Private Sub updateSPOptions()
        If SPCheckBox.Checked Then
            GroupBox1.Visible = False
            profitLabel.Visible = False
            LimitOddsCheckbox.Visible = True

            ' In SP mode the odds box is shown only when the user limits the price.
            If LimitOddsCheckbox.Checked Then
                OddsLabel.Visible = True
                oddsInput.Visible = True

            Else
                OddsLabel.Visible = False
                oddsInput.Visible = False
            End If

            ' The SP limit is a minimum for back bets and a maximum for lay bets, where the amount
            ' entered is the liability.
            If betType = "B" Then
                OddsLabel.Text = "Min odds"
            Else
                OddsLabel.Text = "Max Odds"
                StakeLabel.Text = "Liability"
                RadioButton1.Visible = False
                RadioButton2.Visible = False
                RadioButton3.Visible = False
            End If

            Label1.Visible = False
            Label2.Visible = False

        Else
            ' Binary markets swap the profit label for the outcome-at-0 and outcome-at-100 labels.
            If Not currentTab.binaryMarket Then
                OddsLabel.Text = "Odds"
                StakeLabel.Text = "Stake"
                profitLabel.Visible = True
                CloseProfit0.Visible = False
                CloseProfit100.Visible = False
                Label1.Visible = False
                Label2.Visible = False
            Else
                OddsLabel.Text = "Binary price"
                StakeLabel.Text = "Stake per point"
                profitLabel.Visible = False
                CloseProfit0.Visible = True
                CloseProfit100.Visible = True
                Label1.Visible = True
                Label2.Visible = True
            End If

            OddsLabel.Visible = True
            oddsInput.Visible = True

            ' The keep/SP group needs a market that offers keep or SP bets, and either a race that
            ' is not in play or the allowKeepBetsPlacedInPlay setting.
            If (inPlay = False Or My.Settings.allowKeepBetsPlacedInPlay) And (currentTab.keepBetMarket Or currentTab.bspMarket) Then
                GroupBox1.Visible = True
            Else
                GroupBox1.Visible = False
            End If

            If Not currentTab.keepBetMarket Then
                KeepBetInPlay.Visible = False
            End If

            LimitOddsCheckbox.Visible = False
            ' The minimum-stake gate applies only in SP mode, so leaving SP always re-enables the
            ' place button.
            Button2.Enabled = True

            If betType = "L" Then
                RadioButton1.Visible = True
                RadioButton2.Visible = True
                RadioButton3.Visible = True
            End If

            ' Binary and line markets hide the staking modes even for lay bets, overriding the
            ' lines above.
            If currentTab.binaryMarket Or currentTab.lineMarket Then
                RadioButton1.Visible = False
                RadioButton2.Visible = False
                RadioButton3.Visible = False
            End If

        End If

    End Sub

    ''' <summary>
    ''' Empties the stake and target; with cleared set, the next quick-stake click adds to zero.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        stakeInput.Text = ""
        requiredLiab = 0
        cleared = True
    End Sub

    ''' <summary>
    ''' Prompts for a new amount for quick-stake button n and saves it in the matching AutoStake
    ''' setting, which Load reads on later openings.
    ''' </summary>
    Private Sub inputAltStake(n As Byte)
        Dim stake As Integer
        ' The prompt result is stored in an Integer, so only whole amounts are kept; a result of 0
        ' leaves the button and setting unchanged.
        stake = getVal(displayMyInputBox("Please enter new stake", "Change default stake", "", -1, -1))
        If stake = 0 Then
            Exit Sub
        Else
            Select Case n
                Case 1
                    Stake1.Text = stake.ToString

                    My.Settings.AutoStake1 = stake
                Case 2
                    Stake2.Text = stake.ToString

                    My.Settings.AutoStake2 = stake
                Case 3
                    Stake3.Text = stake.ToString
                    My.Settings.AutoStake3 = stake
                Case 4
                    Stake4.Text = stake.ToString

                    My.Settings.AutoStake4 = stake
                Case 5
                    Stake5.Text = stake.ToString

                    My.Settings.AutoStake5 = stake
                Case 6
                    Stake6.Text = stake.ToString

                    My.Settings.AutoStake6 = stake
                Case 7
                    Stake7.Text = stake.ToString

                    My.Settings.AutoStake7 = stake
                Case 8
                    Stake8.Text = stake.ToString

                    My.Settings.AutoStake8 = stake
            End Select
        End If
    End Sub

    ''' <summary>
    ''' A left click applies the button's amount; any other mouse button opens inputAltStake to
    ''' change it.
    ''' </summary>
    Private Sub Stake1_Click(sender As Object, e As EventArgs) Handles Stake1.Click

        If CType(e, MouseEventArgs).Button = Windows.Forms.MouseButtons.Left Then
            ' Fixed mode edits the stake directly. Example: clicking 5 then 10 on a fresh form
            ' gives a stake of 15.
            If sMode = arbManager.stakingModeConst.staking_mode_fixed Then

                If cleared Then
                    stakeInput.Text = getVal(stakeInput.Text) + getVal(Stake1.Text)
                Else
                    stakeInput.Text = getVal(Stake1.Text)
                    cleared = True
                End If

            Else
                ' Liability and payout modes change the target instead, and
                ' updateProfitLabel(True) re-solves the stake. Example: in liability mode at odds
                ' 4, clicking 20 then 10 gives a liability of 30 and a stake of 10.
                If cleared Then
                    requiredLiab += getVal(Stake1.Text)
                Else
                    requiredLiab = getVal(Stake1.Text)
                    cleared = True
                End If

                updateProfitLabel(True)
            End If
        Else
            inputAltStake(1)
        End If
    End Sub

    ''' <summary>
    ''' Same behaviour as Stake1_Click, for the second quick-stake button.
    ''' </summary>
    Private Sub Stake2_Click(sender As Object, e As EventArgs) Handles Stake2.Click

        If CType(e, MouseEventArgs).Button = Windows.Forms.MouseButtons.Left Then
            If sMode = arbManager.stakingModeConst.staking_mode_fixed Then
                If cleared Then
                    stakeInput.Text = getVal(stakeInput.Text) + getVal(Stake2.Text)
                Else
                    stakeInput.Text = getVal(Stake2.Text)
                    cleared = True
                End If

            Else
                If cleared Then
                    requiredLiab += getVal(Stake2.Text)
                Else
                    requiredLiab = getVal(Stake2.Text)
                    cleared = True
                End If

                updateProfitLabel(True)
            End If
        Else
            inputAltStake(2)
        End If
    End Sub

    ''' <summary>
    ''' Same behaviour as Stake1_Click, for the third quick-stake button.
    ''' </summary>
    Private Sub Stake3_Click(sender As Object, e As EventArgs) Handles Stake3.Click

        If CType(e, MouseEventArgs).Button = Windows.Forms.MouseButtons.Left Then
            If sMode = arbManager.stakingModeConst.staking_mode_fixed Then
                If cleared Then
                    stakeInput.Text = getVal(stakeInput.Text) + getVal(Stake3.Text)
                Else
                    stakeInput.Text = getVal(Stake3.Text)
                    cleared = True
                End If

            Else
                If cleared Then
                    requiredLiab += getVal(Stake3.Text)
                Else
                    requiredLiab = getVal(Stake3.Text)
                    cleared = True
                End If

                updateProfitLabel(True)
            End If
        Else
            inputAltStake(3)
        End If
    End Sub

    ''' <summary>
    ''' Same behaviour as Stake1_Click, for the fourth quick-stake button.
    ''' </summary>
    Private Sub Stake4_Click(sender As Object, e As EventArgs) Handles Stake4.Click

        If CType(e, MouseEventArgs).Button = Windows.Forms.MouseButtons.Left Then
            If sMode = arbManager.stakingModeConst.staking_mode_fixed Then
                If cleared Then
                    stakeInput.Text = getVal(stakeInput.Text) + getVal(Stake4.Text)
                Else
                    stakeInput.Text = getVal(Stake4.Text)
                    cleared = True
                End If

            Else
                If cleared Then
                    requiredLiab += getVal(Stake4.Text)
                Else
                    requiredLiab = getVal(Stake4.Text)
                    cleared = True
                End If

                updateProfitLabel(True)
            End If
        Else
            inputAltStake(4)
        End If
    End Sub

    ''' <summary>
    ''' Same behaviour as Stake1_Click, for the fifth quick-stake button.
    ''' </summary>
    Private Sub Stake5_Click(sender As Object, e As EventArgs) Handles Stake5.Click

        If CType(e, MouseEventArgs).Button = Windows.Forms.MouseButtons.Left Then
            If sMode = arbManager.stakingModeConst.staking_mode_fixed Then
                If cleared Then
                    stakeInput.Text = getVal(stakeInput.Text) + getVal(Stake5.Text)
                Else
                    stakeInput.Text = getVal(Stake5.Text)
                    cleared = True
                End If

            Else
                If cleared Then
                    requiredLiab += getVal(Stake5.Text)
                Else
                    requiredLiab = getVal(Stake5.Text)
                    cleared = True
                End If

                updateProfitLabel(True)
            End If
        Else
            inputAltStake(5)
        End If
    End Sub

    ''' <summary>
    ''' Same behaviour as Stake1_Click, for the sixth quick-stake button.
    ''' </summary>
    Private Sub Stake6_Click(sender As Object, e As EventArgs) Handles Stake6.Click

        If CType(e, MouseEventArgs).Button = Windows.Forms.MouseButtons.Left Then
            If sMode = arbManager.stakingModeConst.staking_mode_fixed Then
                If cleared Then
                    stakeInput.Text = getVal(stakeInput.Text) + getVal(Stake6.Text)
                Else
                    stakeInput.Text = getVal(Stake6.Text)
                    cleared = True
                End If

            Else
                If cleared Then
                    requiredLiab += getVal(Stake6.Text)
                Else
                    requiredLiab = getVal(Stake6.Text)
                    cleared = True
                End If

                updateProfitLabel(True)
            End If
        Else
            inputAltStake(6)
        End If
    End Sub

    ''' <summary>
    ''' Same behaviour as Stake1_Click, for the seventh quick-stake button.
    ''' </summary>
    Private Sub Stake7_Click(sender As Object, e As EventArgs) Handles Stake7.Click

        If CType(e, MouseEventArgs).Button = Windows.Forms.MouseButtons.Left Then
            If sMode = arbManager.stakingModeConst.staking_mode_fixed Then
                If cleared Then
                    stakeInput.Text = getVal(stakeInput.Text) + getVal(Stake7.Text)
                Else
                    stakeInput.Text = getVal(Stake7.Text)
                    cleared = True
                End If

            Else
                If cleared Then
                    requiredLiab += getVal(Stake7.Text)
                Else
                    requiredLiab = getVal(Stake7.Text)
                    cleared = True
                End If

                updateProfitLabel(True)
            End If
        Else
            inputAltStake(7)
        End If
    End Sub

    ''' <summary>
    ''' Same behaviour as Stake1_Click, for the eighth quick-stake button.
    ''' </summary>
    Private Sub Stake8_Click(sender As Object, e As EventArgs) Handles Stake8.Click

        If CType(e, MouseEventArgs).Button = Windows.Forms.MouseButtons.Left Then
            If sMode = arbManager.stakingModeConst.staking_mode_fixed Then
                If cleared Then
                    stakeInput.Text = getVal(stakeInput.Text) + getVal(Stake8.Text)
                Else
                    stakeInput.Text = getVal(Stake8.Text)
                    cleared = True
                End If

            Else
                If cleared Then
                    requiredLiab += getVal(Stake8.Text)
                Else
                    requiredLiab = getVal(Stake8.Text)
                    cleared = True
                End If

                updateProfitLabel(True)
            End If
        Else
            inputAltStake(8)
        End If
    End Sub


    ''' <summary>
    ''' Fixed mode: the user types the stake, and updateProfitLabel leaves it as it is.
    ''' </summary>
    Private Sub RadioButton1_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButton1.CheckedChanged
        If RadioButton1.Checked Then
            sMode = arbManager.stakingModeConst.staking_mode_fixed
            updateProfitLabel(True)
            stakeInput.Enabled = True
        End If

    End Sub

    ''' <summary>
    ''' Liability mode: the stake is re-solved from requiredLiab at the current odds and becomes
    ''' read-only.
    ''' </summary>
    Private Sub RadioButton2_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButton2.CheckedChanged

        If RadioButton2.Checked Then
            sMode = arbManager.stakingModeConst.staking_mode_liability
            updateProfitLabel(True)
            stakeInput.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Payout mode: the stake becomes requiredLiab divided by the odds and is read-only.
    ''' </summary>
    Private Sub RadioButton3_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButton3.CheckedChanged

        If RadioButton3.Checked Then
            sMode = arbManager.stakingModeConst.staking_mode_payout
            updateProfitLabel(True)
            stakeInput.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' The four keep/SP options are mutually exclusive: checking one clears the other three, and
    ''' unchecking one changes nothing, so none at all is allowed.
    ''' </summary>
    Private Sub KeepBetInPlay_CheckedChanged(sender As Object, e As EventArgs) Handles KeepBetInPlay.CheckedChanged
        If KeepBetInPlay.Checked Then
            PlaceBetAtSP.Checked = False
            KeepOffsetInPlay.Checked = False
            KeepOffsetSP.Checked = False

        End If
    End Sub

    Private Sub PlaceBetAtSP_CheckedChanged(sender As Object, e As EventArgs) Handles PlaceBetAtSP.CheckedChanged
        'and visa versa

        If PlaceBetAtSP.Checked Then
            KeepBetInPlay.Checked = False
            KeepOffsetInPlay.Checked = False
            KeepOffsetSP.Checked = False
        End If
    End Sub

    ''' <summary>
    ''' Switches between SP and normal entry, then relayouts through updateSPOptions once the
    ''' what-if state is settled.
    ''' </summary>
    Private Sub SPCheckBox_CheckedChanged(sender As Object, e As EventArgs) Handles SPCheckBox.CheckedChanged
        'check whatif flag
        If SPCheckBox.Checked Then
            If Not IsNothing(currentTab) Then
                ' SP bets have no what-if preview, so the flag is cleared and the grid redrawn.
                currentTab.whatIf = False
                currentTab.gridInterface.refreshCells()
            End If


            'check to see if min stake allowed in APPSettings is exceeded

            If betType = "B" Then
                ' Applies the same minimum-stake gate as stakeInput_TextChanged at the moment SP
                ' is turned on.
                If getVal(stakeInput.Text) < sessMinStake Then
                    Button2.Enabled = False
                Else
                    Button2.Enabled = True
                End If
            End If

            If betType = "L" Then
                If getVal(stakeInput.Text) < sessMinSPLayStake Then
                    Button2.Enabled = False
                Else
                    Button2.Enabled = True
                End If
            End If
        Else
            ' Back to normal entry: the preview is turned back on and recomputed from the current
            ' stake and typed odds.
            currentTab.whatIf = True
            currentTab.calcFuturePosition(selecId, betType, getVal(stakeInput.Text), getVal(oddsInput.textValue), False)
            currentTab.gridInterface.refreshCells()
            updateProfitLabel(False)
        End If

        updateSPOptions()

    End Sub

    ''' <summary>
    ''' Shows or hides the odds box for SP limit pricing.
    ''' </summary>
    Private Sub LimitOddsCheckbox_CheckedChanged(sender As Object, e As EventArgs) Handles LimitOddsCheckbox.CheckedChanged
        updateSPOptions()
    End Sub

    ''' <summary>
    ''' Loads the first back or lay price from the grid row selecId through getRealOdds; when that
    ''' changes the value, oddsInput_ValueChanged recalculates the step and the display.
    ''' </summary>
    Private Sub Button4_Click(sender As Object, e As EventArgs) Handles Button4.Click
        'refresh price
        If Not IsNothing(currentTab) Then
            If betType = "B" Then
                oddsInput.Value = currentTab.getRealOdds(currentTab.BetsData.Rows(selecId)("Back Odds 1").ToString)
            Else
                oddsInput.Value = currentTab.getRealOdds(currentTab.BetsData.Rows(selecId)("Lay Odds 1").ToString)
            End If
        End If
    End Sub

    Private Sub KeepOffsetInPlay_CheckedChanged(sender As Object, e As EventArgs) Handles KeepOffsetInPlay.CheckedChanged
        If KeepOffsetInPlay.Checked Then
            PlaceBetAtSP.Checked = False
            KeepBetInPlay.Checked = False
            KeepOffsetSP.Checked = False
        End If
    End Sub

    Private Sub KeepOffsetSP_CheckedChanged(sender As Object, e As EventArgs) Handles KeepOffsetSP.CheckedChanged
        If KeepOffsetSP.Checked Then
            PlaceBetAtSP.Checked = False
            KeepBetInPlay.Checked = False
            KeepOffsetInPlay.Checked = False
        End If
    End Sub


    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        Dim odds, stake As String
        Dim keepBet, keepOffsetIP, keepOffsetSPChecked, placeAtSP, SP, limitOdds As Boolean

        ' The odds come from the committed Value rather than the typed text, and the stake is
        ' passed as the string form of the parsed number.
        odds = oddsInput.Value.ToString
        stake = getVal(stakeInput.Text)
        keepBet = KeepBetInPlay.Checked
        keepOffsetIP = KeepOffsetInPlay.Checked
        keepOffsetSPChecked = KeepOffsetSP.Checked
        placeAtSP = PlaceBetAtSP.Checked
        SP = SPCheckBox.Checked
        limitOdds = LimitOddsCheckbox.Checked

        currentTab.whatIf = False 'remove the whatif flag when placing bets
        currentTab.gridInterface.refreshCells()
        ' The odds, the stake, the six option flags and a literal True come from the form; every
        ' other argument is taken from betParams.
        currentTab.backLaySelectionVerified(betParams.id, betParams.desc, betParams.bidType, odds, stake, SP, betParams.ignoreMaxLiability, betParams.closeTrade, betParams.tickTrade, betParams.selectionId, betParams.cancelSelecId, betParams.customTickOffset, betParams.customTOPerc, betParams.customAutoLevel, betParams.customOffsetOdds, betParams.customFillKill, betParams.customFillKillAPI, betParams.customStopLoss, betParams.customStopLossSliding, betParams.customSLPerc, betParams.customSLAutoLevel, betParams.customStopLossOdds, betParams.customFillLiab, betParams.silent, betParams.customBetPersistence, betParams.customCalcLiabAPI, True, limitOdds, keepBet, keepOffsetIP, keepOffsetSPChecked, placeAtSP, betParams.callBack, betParams.token, betParams.resubmitOnSuspended, betParams.runInBackground, betParams.mirrorBet)
        ' Closing runs the Closed handler, which clears the keyboard flags and decrements
        ' instanceCount.
        Me.Close()
    End Sub

    ''' <summary>
    ''' Cancels: clears the what-if preview and closes without placing a bet.
    ''' </summary>
    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        currentTab.whatIf = False
        currentTab.gridInterface.refreshCells()
        Me.Close()
    End Sub

    ''' <summary>
    ''' Undoes what Activated and Load set: clears both keyboard flags and removes this form from
    ''' instanceCount.
    ''' </summary>
    Private Sub PlaceBetForm_Closed(sender As Object, e As EventArgs) Handles Me.Closed
        ApplicationLevelKeyboardEvents.ignore = False
        ApplicationLevelKeyboardEvents.acceptCancelBetHotKeysWhenIgnore = False
        instanceCount = instanceCount - 1
    End Sub
End Class
