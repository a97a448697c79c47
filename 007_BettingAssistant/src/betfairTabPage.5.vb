' Places back and lay bets for one market tab and keeps the tab's refresh timing and quick-pick
' selection in step with the market shown. Both bet entry points check the projected liability
' against the tab's maximum and set refreshBetsActive. They then fill a PlaceBets object from the
' tab's checkboxes and option panels, or from caller overrides, and hand it to that object's
' backLaySelection. The grid path reads market and selection fields from the BetsData row and can
' fan the bet out to mirror accounts. The ladder path can first show a confirmation dialog.
' Background placement adds a pending row to the bets manager grid before a worker thread starts.
' The remaining helpers read and write BetsData and BetsManData cells, post status text, and push
' refresh-rate changes to the owning tab's timer.
Imports Microsoft.Web.WebView2.WinForms
Imports System.Data.OleDb
Imports System.Web.HttpUtility
Imports System.Net.Http
Imports System.Data.Common
Imports System.Threading
Imports System.Drawing.Drawing2D
Imports System.Drawing.Text

Partial Public Class betfairTabPage
    Inherits TabPage

    ''' <summary>
    ''' Places a bet for row id of BetsData. Several parameters use sentinel values: a
    ''' customTickOffset, customFillKill or customStopLoss of -1 means "take the value from the
    ''' tab's controls". A customFillKill of -2 turns fill-or-kill off, and any other value is used
    ''' as the fill-or-kill delay. A customBetPersistence of -1 means "use the keep-bet checkboxes",
    ''' 5 and 6 turn the bet into an SP bet, and values below 5 are used directly as inPlayBetType.
    ''' </summary>
    Public Sub backLaySelectionVerified(ByVal id As Integer, ByVal desc As String, ByVal bidType As String, ByVal odds As String, ByVal stake As String, ByVal spBet As Boolean, ByVal ignoreMaxLiability As Boolean, ByVal closeTrade As Boolean, ByVal tickTrade As Boolean, ByVal selectionId As Integer, ByVal cancelSelecId As String, ByVal customTickOffset As Integer, ByVal customTOPerc As Boolean, ByVal customAutoLevel As Boolean, ByVal customOffsetOdds As Decimal, ByVal customFillKill As Decimal, ByVal customFillKillAPI As Boolean, ByVal customStopLoss As Integer, ByVal customStopLossSliding As Boolean, ByVal customSLPerc As Boolean, ByVal customSLAutoLevel As Boolean, ByVal customStopLossOdds As Decimal, ByVal customFillLiab As Boolean, ByVal silent As Boolean, ByVal customBetPersistence As Integer, ByVal customCalcLiabAPI As Boolean, ByVal popUpDisplayed As Boolean, ByVal limitOdds As Boolean, ByVal keepInPlay As Boolean, ByVal keepOffsetInPlay As Boolean, ByVal keepOffsetSP As Boolean, ByVal spInPlay As Boolean, ByVal callBack As BetCallBack, ByVal token As String, ByVal resubmitOnSuspended As Boolean, ByVal runInBackGround As Boolean, ByVal mirrorBet As Boolean)
        ' The liability check takes its numbers from the strings, so non-numeric odds or stake
        ' throw here, before anything is built.
        Dim maxLiability As Decimal = getMaxLiability(id, bidType, CDec(odds), CDec(stake), spBet, 0)

        ' A maximumLiability of 0 means there is no limit. ignoreMaxLiability lets callers bypass
        ' the check entirely. VB's Or evaluates all three operands.
        If maxLiability <= maximumLiability Or maximumLiability = 0 Or ignoreMaxLiability Then
            refreshBetsActive = True


            Dim placeBet As New PlaceBets
            placeBet.tabPage = Me
            placeBet.id = id
            placeBet.bidType = bidType
            placeBet.odds = odds
            placeBet.stake = stake
            placeBet.closeTrade = closeTrade
            placeBet.tickTrade = tickTrade
            ' Line markets never get a tick trade, whatever the caller asked.
            If lineMarket Then placeBet.tickTrade = False
            placeBet.ausMarket = ausMarket
            placeBet.asianMarket = asianMarket
            placeBet.marketId = BetsData.Rows(id)("MarketId")
            ' A selectionId of 0 means "use the selection stored on the BetsData row"; otherwise
            ' the caller's id replaces it.
            If selectionId = 0 Then
                placeBet.selecIds = BetsData.Rows(id)("SelectionId")
            Else
                placeBet.selecIds = selectionId.ToString
            End If
            placeBet.currentSelectionId = cancelSelecId
            placeBet.selection = BetsData.Rows(id)("Selection")
            placeBet.marketType = BetsData.Rows(id)("MarketType")
            placeBet.betsManDataRowCount = BetsManData.Rows.Count
            placeBet.betsDataRowCount = BetsData.Rows.Count
            placeBet.multiBetDescription(0) = desc


            ' The tick offset delay and the don't-wait option are only taken from the controls. A
            ' custom tick offset always gets a zero delay and waits for the offset match.
            If customTickOffset = -1 Then
                placeBet.tickOffsetValue = CInt(tickOffset.Value)
                placeBet.ticksAsPerc = calcTicksAsPercCB.Checked
                placeBet.autoLevel = AutoGreenCB.Checked
                placeBet.tickOffsetDelay = tickOffsetDelay.Value
                placeBet.dontWaitOffsetMatch = dontWaitOffsetMatchCB.Checked
            Else
                placeBet.tickOffsetValue = customTickOffset
                placeBet.ticksAsPerc = customTOPerc
                placeBet.autoLevel = customAutoLevel
                placeBet.tickOffsetDelay = 0
                placeBet.dontWaitOffsetMatch = False
            End If

            placeBet.tickOffsetFixedOdds = customOffsetOdds

            placeBet.tickOffsetFillPerc = CInt(tickOffsetFillPerc.Value)

            ' The exchange-side fill-or-kill option is forced off for historic markets in both the
            ' UI and custom branches. On the -2 branch bfAPIFillKill is left untouched.
            If customFillKill = -1 Then
                placeBet.fillKillCheckBoxChecked = fillKillCheckBox.Checked
                placeBet.bfAPIFillKill = fillKillBfAPICheckBox.Checked
                If historicMarket Then placeBet.bfAPIFillKill = False
                placeBet.fillKillDelayValue = fillKillDelay.Value
            ElseIf customFillKill <> -2 Then
                placeBet.fillKillCheckBoxChecked = True
                placeBet.bfAPIFillKill = customFillKillAPI
                If historicMarket Then placeBet.bfAPIFillKill = False
                placeBet.fillKillDelayValue = customFillKill
            Else
                placeBet.fillKillCheckBoxChecked = False
                placeBet.fillKillDelayValue = 0
            End If

            ' With default stop-loss, the radio button picks exactly one of tick-based stopLoss or
            ' fixed stopLossOdds, and the other is zeroed. With a custom stop-loss, both custom
            ' values are copied as given.
            If customStopLoss = -1 Then
                If stopLossOptionsPanel.RadioButton1.Checked Then
                    placeBet.stopLoss = stopLossOptionsPanel.stopLoss
                    placeBet.stopLossOdds = 0
                Else
                    placeBet.stopLossOdds = stopLossOptionsPanel.stopLossOdds
                    placeBet.stopLoss = 0
                End If

                placeBet.ticksAsPercStopLoss = stopLossOptionsPanel.TicksAsPerc.Checked
                placeBet.slidingStopLoss = stopLossOptionsPanel.Sliding.Checked
                placeBet.stopLossLevelLoss = stopLossOptionsPanel.LevelLoss.Checked
                placeBet.chaseStopLoss = stopLossOptionsPanel.ChaseIfUnmatched.Checked
                placeBet.chaseStopLossDelay = stopLossOptionsPanel.ChaseDelay.Value

                ' Cancel-at-in-play only makes sense before the off, so it is forced off once the
                ' market is already in play.
                If marketInPlay = False Then
                    placeBet.stopLossCancelAtInPlay = stopLossOptionsPanel.CancelAtInPlay.Checked
                Else
                    placeBet.stopLossCancelAtInPlay = False
                End If

            Else
                placeBet.stopLoss = customStopLoss
                placeBet.slidingStopLoss = customStopLossSliding
                placeBet.ticksAsPercStopLoss = customSLPerc
                placeBet.stopLossLevelLoss = customSLAutoLevel
                placeBet.stopLossCancelAtInPlay = False
                placeBet.stopLossOdds = customStopLossOdds
            End If

            placeBet.fillLiability = customFillLiab
            placeBet.calcLiabAPI = customCalcLiabAPI

            placeBet.autoBetUpdate = Nothing

            placeBet.silent = silent

            ' Persistence and SP are only honoured before the off, or in play when the
            ' allowKeepBetsPlacedInPlay setting permits. Otherwise the else branch clears all
            ' three.
            If marketInPlay = False Or My.Settings.allowKeepBetsPlacedInPlay = True Then
                ' Persistence codes 5 and 6 convert the bet to an SP bet. Code 6 additionally sets
                ' limitOdds. These codes are ignored when the caller's popup already chose the
                ' options.
                If customBetPersistence = 5 And popUpDisplayed = False Then
                    spBet = True
                    limitOdds = False
                End If
                If customBetPersistence = 6 And popUpDisplayed = False Then
                    spBet = True
                    limitOdds = True
                End If
                placeBet.spBet = spBet
                placeBet.limitOdds = limitOdds

                placeBet.inPlayBetType = 0
                ' The checkboxes are tested in order, and each later match overwrites the earlier
                ' one. For example, with keep-in-play and SP-in-play both ticked on a non-BSP
                ' market, the type goes to 1 and then back to 0, so no persistence is kept.
                If popUpDisplayed = False Then
                    If customBetPersistence = -1 Then
                        If keepInPlayCheckbox.Checked Then placeBet.inPlayBetType = 1
                        If keepTickOffsetInPlayCB.Checked Then placeBet.inPlayBetType = 3
                        If keepTickOffsetSPCB.Checked Then placeBet.inPlayBetType = 4
                        If spInPlayCheckBox.Checked Then
                            If bspMarket Then
                                placeBet.inPlayBetType = 2
                            Else
                                placeBet.inPlayBetType = 0
                            End If
                        End If
                    ElseIf customBetPersistence < 5 Then
                        placeBet.inPlayBetType = customBetPersistence
                        If bspMarket = False And placeBet.inPlayBetType = 2 Then
                            placeBet.inPlayBetType = 0
                        End If
                    End If
                Else
                    ' When a popup was shown, its four flags replace the tab's checkboxes, with
                    ' the same last-one-wins order and the same BSP downgrade.
                    If keepInPlay Then placeBet.inPlayBetType = 1
                    If keepOffsetInPlay Then placeBet.inPlayBetType = 3
                    If keepOffsetSP Then placeBet.inPlayBetType = 4
                    If spInPlay Then
                        If bspMarket Then
                            placeBet.inPlayBetType = 2
                        Else
                            placeBet.inPlayBetType = 0
                        End If
                    End If
                End If
                ' An SP bet never carries an in-play persistence type.
                If spBet = True Then placeBet.inPlayBetType = 0
            Else
                placeBet.spBet = False
                placeBet.limitOdds = False
                placeBet.inPlayBetType = 0
            End If
            ' An empty SubMarket cell yields an empty subMarket.
            If BetsData.Rows(id)("SubMarket") <> "" Then
                placeBet.subMarket = BetsData.Rows(id)("SubMarket")
            Else
                placeBet.subMarket = ""
            End If

            placeBet.tradingMode = tradingModeCheckBox.Checked
            placeBet.callBack = callBack
            ' The primary bet is never flagged as a mirror bet. The mirrorBet parameter only
            ' controls whether copies are sent to the mirror accounts below.
            placeBet.mirrorBet = False
            placeBet.token = token
            placeBet.resubmitOnSuspended = resubmitOnSuspended
            ' Persistence type 1 is dropped when keepBetMarket is False.
            If keepBetMarket = False And placeBet.inPlayBetType = 1 Then
                placeBet.inPlayBetType = 0
            End If
            Dim mirrorBetHalf As PlaceBets = Nothing
            ' A zero stake places nothing and adds no pending row.
            If placeBet.stake <> 0 Then
                ' Only background placement registers a pending row in the bets manager grid and
                ' can create mirror bets. The synchronous path at the end runs backLaySelection on
                ' the caller's thread with neither.
                If runInBackGround Then
                    placeBet.betsManagerDataRow = betsManGrid.addPendingBet(placeBet.selection, placeBet.bidType, placeBet.stake, placeBet.odds, placeBet.selecIds, placeBet.marketId, placeBet.inPlayBetType)
                    Dim t As New Thread(AddressOf placeBet.backLaySelection)
                    t.IsBackground = True
                    t.Start()

                    If mirrorBet = True Then
                        ' There are six mirror slots. A slot without a session token is skipped.
                        ' Each populated slot gets its own PlaceBets object and its own worker
                        ' thread, running alongside the primary bet.
                        For i As Byte = 0 To 5
                            If mirrorSessionToken(i) <> "" Then

                                mirrorBetHalf = New PlaceBets
                                mirrorBetHalf.mirrorBet = True
                                mirrorBetHalf.mirrorBetId = i
                                mirrorBetHalf.id = placeBet.id
                                mirrorBetHalf.bidType = placeBet.bidType
                                mirrorBetHalf.odds = placeBet.odds
                                mirrorBetHalf.closeTrade = False
                                mirrorBetHalf.tickTrade = False
                                mirrorBetHalf.ausMarket = placeBet.ausMarket
                                mirrorBetHalf.asianMarket = asianMarket
                                mirrorBetHalf.marketId = placeBet.marketId
                                mirrorBetHalf.selecIds = placeBet.selecIds
                                mirrorBetHalf.currentSelectionId = cancelSelecId
                                mirrorBetHalf.selection = placeBet.selection
                                mirrorBetHalf.marketType = placeBet.marketType
                                mirrorBetHalf.betsManDataRowCount = placeBet.betsManDataRowCount
                                mirrorBetHalf.betsDataRowCount = placeBet.betsDataRowCount
                                ' This assigns the same description array to the mirror bet rather
                                ' than a copy, so both objects see later changes to its elements.
                                mirrorBetHalf.multiBetDescription = placeBet.multiBetDescription


                                ' Mirror bets are plain bets: no tick offset, no stop-loss, no SP,
                                ' no trading mode and no close or tick trade, regardless of the
                                ' primary bet's options.
                                mirrorBetHalf.tickOffsetValue = 0
                                mirrorBetHalf.tickOffsetFixedOdds = 0


                                ' The mirror reuses the primary's fill-or-kill rules, apart from
                                ' bfAPIFillKill on the custom-delay branch.
                                If customFillKill = -1 Then
                                    mirrorBetHalf.fillKillCheckBoxChecked = fillKillCheckBox.Checked
                                    mirrorBetHalf.bfAPIFillKill = fillKillBfAPICheckBox.Checked
                                    If historicMarket Then mirrorBetHalf.bfAPIFillKill = False
                                    mirrorBetHalf.fillKillDelayValue = fillKillDelay.Value
                                ElseIf customFillKill <> -2 Then
                                    mirrorBetHalf.fillKillCheckBoxChecked = True
                                    mirrorBetHalf.fillKillDelayValue = customFillKill
                                Else
                                    mirrorBetHalf.fillKillCheckBoxChecked = False
                                    mirrorBetHalf.fillKillDelayValue = 0
                                End If

                                mirrorBetHalf.stopLoss = 0

                                mirrorBetHalf.autoBetUpdate = Nothing
                                mirrorBetHalf.silent = placeBet.silent


                                mirrorBetHalf.spBet = False

                                mirrorBetHalf.subMarket = placeBet.subMarket
                                mirrorBetHalf.tradingMode = False
                                mirrorBetHalf.tabPage = Me
                                mirrorBetHalf.resubmitOnSuspended = resubmitOnSuspended
                                ' The stake is scaled by the slot's back or lay percentage. For
                                ' example, a stake of 10 with mirrorBackPerc 25 gives 2.5.
                                If mirrorBetHalf.bidType = "B" Then
                                    mirrorBetHalf.stake = CDbl(placeBet.stake) * (mirrorBackPerc(i) / 100)
                                Else
                                    mirrorBetHalf.stake = CDbl(placeBet.stake) * (mirrorLayPerc(i) / 100)
                                End If

                                ' A scaled stake below 2 is raised to 2. For example, a stake of 3
                                ' at 50 percent gives 1.5, which becomes "2".
                                If getVal(mirrorBetHalf.stake) < 2 Then
                                    mirrorBetHalf.stake = "2"
                                End If

                                Dim t1 As New Thread(AddressOf mirrorBetHalf.backLaySelection)
                                t1.IsBackground = True
                                t1.Start()
                            End If
                        Next

                    End If
                Else
                    placeBet.backLaySelection()
                End If
            End If
        Else
            ' On refusal, none of the bet object is built and no pending row is added.
            reportMaxLiabilityRefusal(maxLiability)
        End If
    End Sub

    ''' <summary>
    ''' Tells the user that a bet was refused for the maximum liability: the setting chooses
    ''' between a modal box and the status line.
    ''' </summary>
    Private Sub reportMaxLiabilityRefusal(ByVal maxLiability As Decimal)
        If My.Settings.maxLiabPopupEnabled Then
            MsgBox("Bet not placed." & vbLf & "Would exceed max liability of " & currencySymbol & maximumLiability & vbLf & " at " & currencySymbol & maxLiability, MsgBoxStyle.SystemModal)
        Else
            setLastActionLabelText("Bet not placed. Would exceed max liability of " & currencySymbol & maximumLiability & " at " & currencySymbol & maxLiability, Color.Red)
        End If
    End Sub


    ''' <summary>
    ''' The colour is stored in the status panel's Tag and the message in its Text. Any failure is
    ''' swallowed, so a status update cannot interrupt the calling bet logic.
    ''' </summary>
    Public Sub updateActionLabel(ByVal msg As String, ByVal foreCol As Color)
        Try

            MainForm.LastAction.Panels(0).Tag = foreCol
            MainForm.LastAction.Panels(0).Text = msg

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Writes only when the tab uses the Internet interface type, and silently does nothing
    ''' otherwise. A bad row index or column name is swallowed.
    ''' </summary>
    Public Sub updateBetsData(ByVal r As Integer, ByVal id As String, ByVal v As String)
        Try
            If betfairInterfaceType = BetFairInterFaceTypeEnum.Internet Then BetsData.Rows(r)(id) = v
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Returns an empty string for other interface types and for a bad row or column, so callers
    ''' cannot tell a failure from an empty cell.
    ''' </summary>
    Public Function getBetsData(ByVal r As Integer, ByVal id As String) As String
        Try
            If betfairInterfaceType = BetFairInterFaceTypeEnum.Internet Then
                Return BetsData.Rows(r)(id).ToString
            Else
                Return ""
            End If
        Catch ex As Exception
            Return ""
        End Try
    End Function

    Public Function getBetsManData(ByVal r As Integer, ByVal id As String) As String
        Try
            ' DefaultView indexes rows in the view's current sort and filter order, so r is a
            ' position in the view, not in BetsManData.Rows.
            Return BetsManData.DefaultView(r)(id).ToString

        Catch ex As Exception
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Places a bet clicked on a price ladder for selection id, with idx passed on as the bet's row
    ''' id. The flow is: optionally confirm in a dialog, check liability, flash the ladder cell,
    ''' then always place the bet on a background thread. Any exception is swallowed.
    ''' </summary>
    Public Function backLaySelectionLadder(ByVal id As String, ByVal idx As Integer, ByVal bidType As String, ByVal odds As String, ByVal Stake As String, ByVal tickTrade As Boolean, ByVal ignoreOptions As Boolean, ByVal updateAutoBet As AutoBet, Optional ByVal betPersist As Byte = 0, Optional ByVal desc As String = "Ladder interface", Optional ByVal cancelSelecId As String = "", Optional ByVal lGrid As myLadderGrid = Nothing) As Byte
        Try
            Dim r As Integer
            Dim selecIndex As Integer

            If Me.Cursor <> Cursors.Default Then Me.Cursor = Cursors.Default

            Dim runnerName As String = ""
            Dim verifyBack As Boolean = True
            Dim continueBet As Boolean = True
            ' Holding Ctrl skips the confirmation dialog, but only when the
            ' ctrlKeyOverridesVerifyBet setting allows it.
            Dim ctrlDown As Boolean = My.Computer.Keyboard.CtrlKeyDown And My.Settings.ctrlKeyOverridesVerifyBet
            desc += getAllBestOddsBySelecId(currentMarketId, id)
            ' Finds the runner by selection id; the loop does not stop early, so the last match
            ' wins. If no runner matches, selecIndex stays 0 and runnerName stays empty, and both
            ' still reach the liability check and the bet.
            For r = 0 To marketDetails.runners.Length - 1
                If marketDetails.runners(r).selectionId = id Then
                    selecIndex = r
                    runnerName = marketDetails.runners(r).name
                End If
            Next
            If Me.verifyBetsCheckBox.Checked = True And ctrlDown = False Then
                Dim updateBetFromLadder As New UpdateBetForm
                MainForm.AddOwnedForm(updateBetFromLadder)
                updateBetFromLadder.betType = bidType
                updateBetFromLadder.oddsInput.tb = Me
                ' The odds box range depends on the market kind: binary markets allow 0.1 to 99.9
                ' in 0.1 steps, and Asian markets allow 1.01 to 1000 in 0.01 steps. Line markets
                ' use their own unit limits. If several flags are set, the later block's limits
                ' win.
                If binaryMarket Then
                    updateBetFromLadder.oddsInput.Minimum = CDec(0.1)
                    updateBetFromLadder.oddsInput.Maximum = CDec(99.9)
                    updateBetFromLadder.oddsInput.Increment = CDec(0.1)
                    updateBetFromLadder.binaryMarket = True
                    updateBetFromLadder.oddsInput.binaryMarket = True
                    updateBetFromLadder.Label4.Visible = True
                    updateBetFromLadder.Label5.Visible = True
                    updateBetFromLadder.Close0Profit.Visible = True
                    updateBetFromLadder.Close100Profit.Visible = True
                    updateBetFromLadder.profitLabel.Visible = False
                End If
                If asianMarket = True Then
                    updateBetFromLadder.oddsInput.Minimum = CDec(1.01)
                    updateBetFromLadder.oddsInput.Maximum = CDec(1000)
                    updateBetFromLadder.oddsInput.Increment = CDec(0.01)
                    updateBetFromLadder.asianMarket = True
                    updateBetFromLadder.oddsInput.asianMarket = True
                End If
                If lineMarket = True Then
                    updateBetFromLadder.oddsInput.Minimum = lineMarketMinUnit
                    updateBetFromLadder.oddsInput.Maximum = lineMarketMaxUnit
                    updateBetFromLadder.oddsInput.Increment = lineMarketInterval
                    updateBetFromLadder.lineMarket = True
                    updateBetFromLadder.lineMarketInterval = CInt(lineMarketInterval)
                    updateBetFromLadder.Label2.Text = lineMarketUnit
                    updateBetFromLadder.profitLabel.Visible = False
                End If
                Dim currentOdds As Decimal = getVal(odds)
                updateBetFromLadder.oddsInput.Value = currentOdds
                updateBetFromLadder.stakeInput.Text = Stake

                ' Binary markets swap the wording and colours: a lay is shown as "Buying" in the
                ' back colour, and a back as "Selling" in the lay colour. Line markets show Over
                ' for lay and Under for back.
                If bidType = "L" Then
                    If Not binaryMarket Then
                        If lineMarket = False Then
                            updateBetFromLadder.Text = "Laying " & runnerName
                        Else
                            updateBetFromLadder.Text = "Over"
                        End If
                        updateBetFromLadder.BackColor = My.Settings.layOddsColor
                    Else
                        updateBetFromLadder.Text = "Buying " & binaryMarketName
                        updateBetFromLadder.BackColor = My.Settings.backOddsColor
                    End If
                Else
                    If Not binaryMarket Then
                        If lineMarket = False Then
                            updateBetFromLadder.Text = "Backing " & runnerName
                        Else
                            updateBetFromLadder.Text = "Under"
                        End If
                        updateBetFromLadder.BackColor = My.Settings.backOddsColor
                    Else
                        updateBetFromLadder.Text = "Selling " & binaryMarketName
                        updateBetFromLadder.BackColor = My.Settings.layOddsColor
                    End If
                End If
                updateBetFromLadder.Button2.Text = "OK"
                updateBetFromLadder.Label1.Visible = False
                updateBetFromLadder.stakeInput.ReadOnly = False
                ' On OK, the edited odds are rounded to two decimals and the stake is re-read as
                ' text. Cancelling sets continueBet to False, so nothing is checked or placed.
                If updateBetFromLadder.ShowDialog() = DialogResult.OK Then
                    odds = Math.Round(getVal(updateBetFromLadder.oddsInput.Value.ToString), 2)
                    Stake = updateBetFromLadder.stakeInput.Text
                Else
                    continueBet = False
                End If

                updateBetFromLadder.Dispose()
                ' A confirmed bet is flashed on the ladder with a third argument of 0 below.
                ' Unconfirmed bets use the in-play delay.
                verifyBack = False

            End If
            If continueBet Then
                ' Unlike the grid path, there is no bypass of the maximum liability here. A
                ' refusal always shows the modal box, whatever the maxLiabPopupEnabled setting.
                Dim maxLiability As Decimal = getMaxLiability(selecIndex, bidType, CDec(odds), CDec(Stake), False, id)

                If maxLiability <= maximumLiability Or maximumLiability = 0 Then

                    If IsNothing(lGrid) = False Then
                        If verifyBack = True Then
                            ' The delay is doubled when the stake is below the session minimum
                            ' stake and the potential payout, stake × (odds − 1), is below the
                            ' minimum payout. For example, a stake of 1 at odds 3 with a minimum
                            ' stake of 2 and a minimum payout of 10 gives a payout of 2 < 10, so
                            ' the delay doubles. The ignoreMinPayout setting raises the payout
                            ' threshold to 100000000, so in practice only the stake test decides.
                            Dim bfMinPayOut As Decimal = sessMinPayout
                            If My.Settings.ignoreMinPayout = True Then bfMinPayOut = 100000000
                            If getVal(Stake) < sessMinStake And getVal(Stake) * (getVal(odds) - 1) < bfMinPayOut Then
                                lGrid.hiliteClick(bidType, CDec(odds), inPlayDelay * 2)
                            Else
                                lGrid.hiliteClick(bidType, CDec(odds), inPlayDelay)
                            End If
                        Else
                            lGrid.hiliteClick(bidType, CDec(odds), 0)
                        End If


                    End If
                    refreshBetsActive = True
                    Dim placeBet As New PlaceBets
                    placeBet.tabPage = Me
                    placeBet.id = idx
                    placeBet.bidType = bidType
                    placeBet.odds = odds
                    placeBet.stake = Stake
                    placeBet.tickTrade = tickTrade
                    If lineMarket = True Then placeBet.tickTrade = False
                    placeBet.closeTrade = False
                    placeBet.ausMarket = ausMarket
                    placeBet.marketId = currentMarketId
                    placeBet.selecIds = id
                    placeBet.currentSelectionId = cancelSelecId
                    placeBet.selection = runnerName
                    ' Ladder bets always carry market type "O" and sub-market "0" rather than
                    ' values read from BetsData.
                    placeBet.marketType = "O"
                    placeBet.subMarket = "0"
                    placeBet.betsDataRowCount = BetsData.Rows.Count
                    placeBet.betsManDataRowCount = BetsManData.Rows.Count
                    placeBet.autoBetUpdate = updateAutoBet
                    placeBet.inPlayBetType = 0
                    placeBet.autoLevel = AutoGreenCB.Checked
                    placeBet.slidingStopLoss = stopLossOptionsPanel.Sliding.Checked
                    placeBet.chaseStopLoss = stopLossOptionsPanel.ChaseIfUnmatched.Checked
                    placeBet.chaseStopLossDelay = stopLossOptionsPanel.ChaseDelay.Value
                    If marketInPlay = False Then
                        placeBet.stopLossCancelAtInPlay = stopLossOptionsPanel.CancelAtInPlay.Checked
                    Else
                        placeBet.stopLossCancelAtInPlay = False
                    End If

                    ' Keep-bet options are applied only before the off, with the same
                    ' last-checkbox-wins order as the grid path. A non-zero betPersist then
                    ' overrides them all.
                    If marketInPlay = False Then
                        If keepInPlayCheckbox.Checked Then placeBet.inPlayBetType = 1
                        If keepTickOffsetInPlayCB.Checked Then placeBet.inPlayBetType = 3
                        If keepTickOffsetSPCB.Checked Then placeBet.inPlayBetType = 4
                        If spInPlayCheckBox.Checked Then
                            If bspMarket Then
                                placeBet.inPlayBetType = 2
                            Else
                                placeBet.inPlayBetType = 0
                            End If
                        End If
                        If betPersist <> 0 Then placeBet.inPlayBetType = betPersist
                    End If


                    ' ignoreOptions places a bare bet with no trading mode, tick offset,
                    ' fill-or-kill or stop-loss. Otherwise every option comes from the tab's
                    ' current controls.
                    If Not ignoreOptions Then
                        placeBet.tradingMode = tradingModeCheckBox.Checked
                        placeBet.tickOffsetValue = CInt(tickOffset.Value)
                        placeBet.ticksAsPerc = calcTicksAsPercCB.Checked

                        placeBet.ticksAsPercStopLoss = stopLossOptionsPanel.TicksAsPerc.Checked
                        placeBet.tickOffsetDelay = tickOffsetDelay.Value
                        placeBet.tickOffsetFillPerc = CInt(tickOffsetFillPerc.Value)
                        placeBet.fillKillCheckBoxChecked = fillKillCheckBox.Checked
                        placeBet.bfAPIFillKill = fillKillBfAPICheckBox.Checked
                        If historicMarket Then placeBet.bfAPIFillKill = False
                        placeBet.fillKillDelayValue = fillKillDelay.Value
                        placeBet.stopLossLevelLoss = stopLossOptionsPanel.LevelLoss.Checked
                        If stopLossOptionsPanel.RadioButton1.Checked Then
                            placeBet.stopLoss = stopLossOptionsPanel.stopLoss
                            placeBet.stopLossOdds = 0
                        Else
                            placeBet.stopLossOdds = stopLossOptionsPanel.stopLossOdds
                            placeBet.stopLoss = 0
                        End If
                    Else
                        placeBet.tradingMode = False
                        placeBet.tickOffsetValue = 0
                        placeBet.tickOffsetDelay = 0
                        placeBet.tickOffsetFillPerc = 0
                        placeBet.fillKillCheckBoxChecked = False
                        placeBet.fillKillDelayValue = 0
                        placeBet.stopLoss = 0
                    End If
                    placeBet.multiBetDescription = {desc}

                    ' As on the grid path, persistence type 1 is dropped when keepBetMarket is
                    ' False.
                    If keepBetMarket = False And placeBet.inPlayBetType = 1 Then
                        placeBet.inPlayBetType = 0
                    End If
                    ' A zero stake places nothing. Otherwise the pending row is added before the
                    ' worker thread starts.
                    If placeBet.stake <> 0 Then
                        placeBet.betsManagerDataRow = betsManGrid.addPendingBet(placeBet.selection, placeBet.bidType, placeBet.stake, placeBet.odds, placeBet.selecIds, placeBet.marketId, placeBet.inPlayBetType)
                        Dim t1 As New Thread(AddressOf placeBet.backLaySelection)
                        t1.IsBackground = True
                        t1.Start()
                    End If
                Else
                    MsgBox("Bet not placed." & vbLf & "Would exceed max liability of " & currencySymbol & maximumLiability & vbLf & " at " & currencySymbol & maxLiability, MsgBoxStyle.SystemModal)
                End If
            End If
        Catch ex As Exception

        End Try
    End Function


    ''' <summary>
    ''' Reacts to a change of the refresh-rate control. It passes the new rate to the tennis score
    ''' feed and the tick-offset delay, then to the refresh timer of the owning tab. Errors are
    ''' logged rather than raised.
    ''' </summary>
    Private Sub DoRefreshRateChange() Handles refreshRate.OnValueChanged
        Try
            If beingCreated Then Exit Sub
            ' This tests the rate in effect before the change, because currentRefreshRate is only
            ' updated afterwards.
            If currentRefreshRate > 100 Then
                logRefreshCount = 10
            End If
            Dim st As StackTrace = New StackTrace(True)

            For i As Integer = 0 To st.FrameCount - 1

                'See Stack trace          
                Dim sf As StackFrame = st.GetFrame(i)

            Next


            currentRefreshRate = refreshRate.Value


            If 1 = 1 Then
                ' Re-subscribes the tennis score feed at the new rate using the first two runners.
                ' A market with fewer than two runners throws here, and the error is logged by the
                ' outer handler.
                If IsNothing(exchAPI.betfairTennisScores) = False Then
                    If IsNothing(marketDetails) = False Then
                        Dim id1 As Integer = marketDetails.runners(0).selectionId
                        Dim id2 As Integer = marketDetails.runners(1).selectionId
                        exchAPI.betfairTennisScores.subscribeEvent(CInt(currentMarketNode.bfEvent.parentId), id1, id2, CInt(currentRefreshRate))
                    End If

                End If
            End If

            ' The tick-offset delay is raised to at least the refresh rate, while a delay of 0 is
            ' left alone. For example, a delay of 1 with a rate of 2 becomes 2.
            If tickOffsetDelay.Value < refreshRate.Value And tickOffsetDelay.Value <> 0 Then
                tickOffsetDelay.Value = refreshRate.Value
            End If

            ' Resolves the tab whose timer and rate apply. Layout row 0 means this tab, or its
            ' parent if it has one. Row n means page n−1 of the resolved tab's TabControl2, cast
            ' to a betfairTabPage.
            Dim parentTP As betfairTabPage
            If IsNothing(parentTabPage) = True Then
                parentTP = Me
            Else
                parentTP = parentTabPage
            End If
            Dim selecLayoutR As Integer = parentTP.selectedLayoutRow
            If selecLayoutR = 0 Then
                If IsNothing(parentTabPage) = True Then
                    parentTP = Me
                Else
                    parentTP = parentTabPage
                End If
            Else
                parentTP = parentTP.TabControl2.TabPages(selecLayoutR - 1)
            End If

            ' Automatic changes reset their own flag first. The timer interval is the rate in
            ' seconds × 1000. Anything under 200 ms becomes 100 ms, so a rate of 0.15 gives 150
            ' and then 100. The resolved tab's rate is then copied back onto the parent, or onto
            ' this tab's own control.
            If refreshRateChangedAutomatically Then
                refreshRateChangedAutomatically = False
                RefreshRateChanged = True
                refreshTimer.Interval = refreshRate.Value * 1000
                If refreshTimer.Interval < 200 Then refreshTimer.Interval = 100
                If IsNothing(parentTabPage) = False Then
                    parentTabPage.refreshRate.Value = parentTP.refreshRate.Value
                Else
                    refreshRate.Value = parentTP.refreshRate.Value
                End If
            Else
                ' Manual changes only retime a timer when this tab has no parent. The 100 ms floor
                ' applies only when allowFastRefresh is False.
                If IsNothing(parentTabPage) = True Then
                    parentTP.RefreshRateChanged = True
                    If IsNothing(parentTP.refreshTimer) = False Then
                        parentTP.refreshTimer.Interval = refreshRate.Value * 1000
                        If allowFastRefresh = False Then
                            If parentTP.refreshTimer.Interval < 200 Then parentTP.refreshTimer.Interval = 100
                        End If
                    End If
                End If
            End If
            ' The main form recomputes its fastest rate after every change that passes the early
            ' exit.
            MainForm.getFastestRefreshRate()
        Catch ex As Exception
            logDiagnostic(Nothing, ex.ToString, Nothing)
        End Try
    End Sub


    ''' <summary>
    ''' Highlights the quick-pick entry whose event id matches the given market id, or clears the
    ''' highlight when none matches. An empty list is left untouched.
    ''' </summary>
    Public Sub checkQuickPickList(ByVal currentMarketID As String)
        Try
            If quickPickList.Items.Count <> 0 Then
                Dim i As Integer
                Dim found As Boolean
                For i = 0 To quickPickList.Items.Count - 1
                    ' Because And does not short-circuit, CDbl runs for every item. A non-numeric
                    ' id therefore throws on the first item and leaves the selection unchanged. An
                    ' id of 0 or below never matches.
                    If CType(quickPickList.Items(i), eventTreeNode).bfEvent.eventId = currentMarketID And CDbl(currentMarketID) > 0 Then
                        ' The index is only written when it differs, to avoid redundant updates of
                        ' the list.
                        If quickPickList.selecIndex <> i Then
                            quickPickList.selecIndex = i
                        End If
                        found = True
                        Exit For
                    End If
                Next


                ' Clearing to -1 is followed by a Refresh so the old highlight disappears; nothing
                ' is redrawn if it was already -1.
                If found = False Then
                    If quickPickList.selecIndex <> -1 Then
                        quickPickList.selecIndex = -1
                        quickPickList.Refresh()
                    End If
                End If
            End If

        Catch ex As Exception

        End Try
    End Sub

End Class
