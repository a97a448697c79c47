Imports System.Threading

Partial Public Class betfairTabPage
    Inherits TabPage

#Region "Header buttons"

    Private Sub closeAllButton_Click(sender As Object, e As EventArgs) Handles closeAllButton.Click
        placeMultiGreenUpBets(False)
    End Sub

    Private Sub altCloseAllButton_Click(sender As Object, e As EventArgs) Handles altCloseAllButton.Click
        placeMultiGreenUpBets(True)
    End Sub

    ''' <summary>
    ''' The level profit column is worked out afresh as the pointer reaches the button, so a click
    ''' closes the positions it shows.
    ''' </summary>
    Private Sub closeAllButton_MouseEnter(sender As Object, e As EventArgs) Handles closeAllButton.MouseEnter
        calcGreenUp()
    End Sub

    ''' <summary>
    ''' A right click starts the auto close: once the seconds asked for have run down in the count
    ''' down label, all positions are closed. The cancel button beside the label stops it.
    ''' </summary>
    Private Sub closeAllButton_MouseDown(sender As Object, e As MouseEventArgs) Handles closeAllButton.MouseDown
        If e.Button <> MouseButtons.Right Then Exit Sub
        Dim secs As Decimal = getVal(InputBox("Close all positions in (seconds):", "Auto close", "60"))
        If secs <= 0 Then Exit Sub
        stopAutoClose()
        autoCloseTime = Now.AddSeconds(secs)
        autoCloseCountDown.Visible = True
        autoCloseCancelButton.Visible = True
        autoCloseTimer = New Threading.Timer(AddressOf autoCloseTick, Nothing, 0, 1000)
    End Sub

    Private Sub autoCloseCancelButton_Click(sender As Object, e As EventArgs) Handles autoCloseCancelButton.Click
        stopAutoClose()
        setLastActionLabelText("Last action: auto close cancelled", Color.White)
    End Sub

    Private Sub stopAutoClose()
        If Not IsNothing(autoCloseTimer) Then autoCloseTimer.Dispose()
        autoCloseTimer = Nothing
        autoCloseCountDown.Visible = False
        autoCloseCancelButton.Visible = False
    End Sub

    ''' <summary>
    ''' Callback of autoCloseTimer (thread pool): the count down is shown on the UI thread, and at
    ''' zero the positions are closed.
    ''' </summary>
    Private Sub autoCloseTick(ByVal state As Object)
        Try
            If closing Or Not IsHandleCreated Then Exit Sub
            BeginInvoke(New MethodInvoker(Sub()
                                              If IsNothing(autoCloseTimer) Then Exit Sub
                                              Dim left As TimeSpan = autoCloseTime - Now
                                              If left.TotalSeconds <= 0 Then
                                                  stopAutoClose()
                                                  placeMultiGreenUpBets(False)
                                              Else
                                                  autoCloseCountDown.Text = String.Format("{0:00}:{1:00}:{2:00}", Math.Floor(left.TotalHours), left.Minutes, left.Seconds)
                                              End If
                                          End Sub))
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Sets the auto cash-out level of the market (0 cancels it), as the Excel CASHOUT trigger
    ''' does: a new level is sent only while the highest profit is at least 0.02 and above it.
    ''' </summary>
    Private Sub autoCashoutButton_Click(sender As Object, e As EventArgs) Handles autoCashoutButton.Click
        Dim answer As String = InputBox("Auto cash out at a profit of (0 cancels):", "Auto Cashout", autoCashoutLevel.ToString("0.00"))
        If answer = "" Then Exit Sub
        Dim level As Decimal = getVal(answer)
        Dim marketId As String = String.Format("1.{0}", currentMarketId)
        Dim t As New Thread(Sub()
                                Try
                                    Dim api As New exchAPI
                                    Dim ok As Boolean
                                    If level = autoCashoutLevel Then
                                        ok = True
                                    ElseIf level > 0 Then
                                        ok = highestProfit >= CDec(0.02) And level < highestProfit AndAlso api.setCashOut(marketId, level).Result
                                    Else
                                        ok = api.cancelCashOut(marketId).Result
                                    End If
                                    If ok Then
                                        autoCashoutLevel = Math.Max(level, 0)
                                    Else
                                        setLastActionLabelText("Auto cashout not set", Color.Red)
                                    End If
                                Catch ex As Exception
                                    logDiagnostic(Me, "autoCashoutButton:" & ex.ToString)
                                End Try
                            End Sub)
        t.IsBackground = True
        t.Start()
    End Sub

    Private Sub backFieldButton_Click(sender As Object, e As EventArgs) Handles backFieldButton.Click
        backField(True, verifyBetsCheckBox.Checked)
    End Sub

    Private Sub cancelBetsButton_Click(sender As Object, e As EventArgs) Handles cancelBetsButton.Click, cancelBetsButton1.Click, ladderCancelAllButton.Click
        cancelUnmatched(False, "", "", True)
    End Sub

    ''' <summary>
    ''' "Cancel all bets (All markets)": the unmatched bets of every market tab and of the markets
    ''' of their coupons.
    ''' </summary>
    Private Sub cancelBetsButton2_Click(sender As Object, e As EventArgs) Handles cancelBetsButton2.Click
        For Each tp As betfairTabPage In MainForm.TabControl1.TabPages
            tp.cancelUnmatched(False, "", "", True)
            For Each sub_ As betfairTabPage In tp.TabControl2.TabPages
                sub_.cancelUnmatched(False, "", "", True)
            Next
        Next
    End Sub

    Private Sub ladderCloseAllLabel_Click(sender As Object, e As EventArgs) Handles ladderCloseAllLabel.Click
        placeLadderHedgeAllBets()
    End Sub

    Private Sub switchInterface_Click(sender As Object, e As EventArgs) Handles gridToLadderButton.Click, ladderToGridButton.Click
        switchInterfaceClicked(False)
    End Sub

    Private Sub ladderXMButton_Click(sender As Object, e As EventArgs) Handles ladderXMButton.Click
        toggleCrossMatching()
    End Sub

    Private Sub popupLadderButton_Click(sender As Object, e As EventArgs) Handles popupLadderButton.Click
        Dim lp As New LadderPopup(Me)
        lp.Show()
        ' The first build, after Load has sized the window, with the rows and columns last asked for.
        lp.addLadders(CInt(My.Settings.ladderPopUpRows), CInt(My.Settings.ladderPopColumns), False)
    End Sub

    Private Sub ladderLiveStreamButton_Click(sender As Object, e As EventArgs) Handles ladderLiveStreamButton.Click
        LadderPopup.showLiveStream(Me)
    End Sub

    ''' <summary>
    ''' The price charts of all the market's runners, in the market's order.
    ''' </summary>
    Private Sub ladderChartsButton_Click(sender As Object, e As EventArgs) Handles ladderChartsButton.Click
        LadderPopup.showCharts(Me, Nothing, 0, 0)
    End Sub

    Private Sub manualRefresh_Click(sender As Object, e As EventArgs) Handles manualRefreshButton.Click, manualRefreshIcon.Click, totalMatchedLabel.DoubleClick
        requestRefresh()
    End Sub

    Private Sub refreshBetsButton_Click(sender As Object, e As EventArgs) Handles refreshBetsButton.Click
        requestBetsRefresh()
    End Sub

    Private Sub myBetsToolStripButton_Click(sender As Object, e As EventArgs) Handles myBetsToolStripButton.Click
        toggleBetsManagerDisplayed()
        My.Settings.myBetsDisplayed = betsManagerDisplayed
    End Sub

    ''' <summary>
    ''' The bets manager options; bets are read again when a change asks for it.
    ''' </summary>
    Private Sub myBetsOptionsToolStripButton_Click(sender As Object, e As EventArgs) Handles myBetsOptionsToolStripButton.Click
        Using f As New MyBetsOptions
            If f.ShowDialog() = DialogResult.OK And f.refreshRequired Then requestBetsRefresh()
        End Using
    End Sub

    ''' <summary>
    ''' Shows only the unmatched bets ("U") of the bets manager while ticked.
    ''' </summary>
    Private Sub filterUnmatchedBetsManager_CheckedChanged(sender As Object, e As EventArgs) Handles filterUnmatchedBetsManager.CheckedChanged
        BetsManData.DefaultView.RowFilter = If(filterUnmatchedBetsManager.Checked, "Status = 'U'", "")
        showBetsManData()
    End Sub

    Private Sub testButton_Click(sender As Object, e As EventArgs) Handles testButton.Click
        testBelowMinStakes()
    End Sub

    Private Sub closeMenuItem_Click(sender As Object, e As EventArgs) Handles closeMenuItem.Click
        closeMarket()
    End Sub

    ''' <summary>
    ''' Adds a stop loss on the selection chosen in the stop loss box to the stop loss bets window,
    ''' inactive, so the user sets its odds before making it active.
    ''' </summary>
    Private Sub stopLossSubmitButton_Click(sender As Object, e As EventArgs) Handles stopLossSubmitButton.Click
        If stopLossSelection.SelectedIndex = -1 Then Exit Sub
        If IsNothing(stopLBetsForm) Then stopLBetsForm = New StopLossBetsForm(Me)
        stopLBetsForm.addSelection(stopLossSelection.SelectedIndex, False)
        stopLBetsForm.Show()
        setStopLossButtonActive(True)
    End Sub

#End Region

#Region "Markets and quick pick"

    ''' <summary>
    ''' Lists the markets again and shows the market tree, which its X hides.
    ''' </summary>
    Private Sub marketsRefreshButton_Click(sender As Object, e As EventArgs) Handles marketsRefreshButton.Click
        MainForm.selectMarketTreeFrm.Show()
        listMarkets(True, Nothing)
    End Sub

    ''' <summary>
    ''' Finds the first market of the tree whose name or path holds the text asked for and shows
    ''' it in the tree.
    ''' </summary>
    Private Sub marketSearchButton_Click(sender As Object, e As EventArgs) Handles marketSearchButton.Click
        Dim key As String = InputBox("Market name:", "Search").Trim
        If key = "" Then Exit Sub
        Dim tree As MyTreeView = MainForm.selectMarketTreeFrm.selectMarketTree
        Dim found() As eventTreeNode = tree.searchMarkets(key, "", False, False, Date.MinValue, Date.MaxValue)
        If IsNothing(found) Then
            MsgBox("No market found for " & key)
            Exit Sub
        End If
        tree.SelectedNode = found(0)
        found(0).EnsureVisible()
    End Sub

    Private Sub selectMarketClose_Click(sender As Object, e As EventArgs) Handles selectMarketClose.Click
        MainForm.selectMarketTreeFrm.Hide()
    End Sub

    ''' <summary>
    ''' Enter opens the market picked in the quick pick list; Delete takes it off the list.
    ''' </summary>
    Private Sub quickPickList_KeyUp(sender As Object, e As KeyEventArgs) Handles quickPickList.KeyUp
        Dim i As Integer = quickPickList.SelectedIndex
        If i = -1 Then Exit Sub
        If e.KeyCode = Keys.Enter Then
            quickPickList.selecIndex = i
        ElseIf e.KeyCode = Keys.Delete Then
            quickPickList.Items.RemoveAt(i)
            quickPickList.itemsList.RemoveAt(i)
            checkQuickPickList(currentMarketId)
            quickPickItemsDeleted()
            quickPickListContentChanged()
        End If
    End Sub

    ''' <summary>
    ''' While the pointer is over the list the mouse wheel scrolls it, as for the market tree.
    ''' </summary>
    Private Sub quickPickList_MouseEnter(sender As Object, e As EventArgs) Handles quickPickList.MouseEnter
        RedirectMessageFilter.AddMessageFilter(quickPickList.Handle)
    End Sub

    Private Sub wheelTarget_MouseLeave(sender As Object, e As EventArgs) Handles quickPickList.MouseLeave, betsManGrid.MouseLeave
        RedirectMessageFilter.RemoveMessageFilter()
    End Sub

    Private Sub betsManGrid_MouseEnter(sender As Object, e As EventArgs) Handles betsManGrid.MouseEnter
        RedirectMessageFilter.AddMessageFilter(betsManGrid.Handle)
    End Sub

    ''' <summary>
    ''' The owner-drawn quick pick items are drawn again at the panel's new width.
    ''' </summary>
    Private Sub leftPanel_Resize(sender As Object, e As EventArgs) Handles leftPanel.Resize
        If Not IsNothing(quickPickList) Then quickPickList.Invalidate()
    End Sub

#End Region

#Region "Prices area"

    ''' <summary>
    ''' As over the grids themselves: the space bar is ignored and, where the setting asks for it,
    ''' the mouse wheel scrolls the grids while the pointer is over them.
    ''' </summary>
    Private Sub pricesPanelTableLayoutPanel_MouseEnter(sender As Object, e As EventArgs) Handles pricesPanelTableLayoutPanel.MouseEnter
        ApplicationLevelKeyboardEvents.ignoreSpaceBar = True
        If My.Settings.mouseWheelScrollsGrid Then RedirectMessageFilter.AddMessageFilter(pricesPanelTableLayoutPanel.Handle)
    End Sub

    Private Sub pricesPanelTableLayoutPanel_MouseLeave(sender As Object, e As EventArgs) Handles pricesPanelTableLayoutPanel.MouseLeave
        ApplicationLevelKeyboardEvents.ignoreSpaceBar = False
        If My.Settings.mouseWheelScrollsGrid Then RedirectMessageFilter.RemoveMessageFilter()
    End Sub

    ''' <summary>
    ''' Sorts the runners of the grid in the order chosen, as they stand now; a choice made by the
    ''' user also becomes the order new markets open with (runnerOrder). Runners without a price, draw
    ''' or SP go last. "Other" keeps the order shown.
    ''' </summary>
    Private Sub gridSortOrder_SelectedIndexChanged(sender As Object, e As EventArgs) Handles gridSortOrder.SelectedIndexChanged
        Dim order As Integer = gridSortOrder.SelectedIndex
        If order = -1 Or order = 9 Then Exit Sub
        If Not ignoreSortOrderChange Then runnerOrder = order
        Try
            For i As Integer = 0 To BetsData.Rows.Count - 1
                Dim row As DataRow = BetsData.Rows(i)
                Dim k As Decimal = 0
                Select Case order
                    Case 1 : k = getOdds(row("Back Odds 1").ToString)
                    Case 2 : k = getOdds(row("Lay Odds 1").ToString)
                    Case 3 : k = getVal(row("raceCardNo").ToString)
                    Case 5 : k = If(IsNothing(stallDraw) OrElse i > stallDraw.Length - 1, 0, stallDraw(i))
                    Case 6 : k = If(IsNothing(stallDraw) OrElse i > stallDraw.Length - 1, 0, -stallDraw(i))
                    Case 7 : k = -getVal(row("totalMatched").ToString)
                    Case 8 : k = getVal(row("projectedSP").ToString)
                End Select
                If k = 0 And order <> 7 Then k = Decimal.MaxValue
                row("sortKey") = k
            Next
            Select Case order
                Case 0 : BetsData.DefaultView.Sort = ""
                Case 4 : BetsData.DefaultView.Sort = "Selection"
                Case Else : BetsData.DefaultView.Sort = "sortKey, index"
            End Select
            If Not IsNothing(gridInterface) Then gridInterface.refreshCells()
        Catch ex As Exception
            logDiagnostic(Me, "gridSortOrder:" & ex.ToString)
        End Try
    End Sub

    Private Sub pricesPanel_SizeChanged(sender As Object, e As EventArgs) Handles pricesPanel.SizeChanged
        resizeTableLayout()
    End Sub

    ''' <summary>
    ''' The race progress bar and the historic time line span the header's width.
    ''' </summary>
    Private Sub pricesHeaderRightPanel_Resize(sender As Object, e As EventArgs) Handles pricesHeaderRightPanel.Resize
        If Not IsNothing(raceProgBar) Then raceProgBar.Width = pricesHeaderRightPanel.Width
        If historicMarket And IsNothing(parentTabPage) AndAlso pricesHeaderRightPanel.Controls.Contains(MainForm.HistoricTimeLine) Then
            MainForm.HistoricTimeLine.Width = pricesHeaderRightPanel.Width
        End If
    End Sub

#End Region

#Region "Betting options"

    ''' <summary>
    ''' The four ways to keep a bet at the off exclude each other, as the automation interface sets
    ''' them: ticking one clears the other three.
    ''' </summary>
    Private Sub keepBetOption_CheckedChanged(sender As Object, e As EventArgs) Handles keepInPlayCheckbox.CheckedChanged, spInPlayCheckBox.CheckedChanged, keepTickOffsetInPlayCB.CheckedChanged, keepTickOffsetSPCB.CheckedChanged
        If Not CType(sender, CheckBox).Checked Then Exit Sub
        For Each cb As CheckBox In {keepInPlayCheckbox, spInPlayCheckBox, keepTickOffsetInPlayCB, keepTickOffsetSPCB}
            If Not cb Is sender Then cb.Checked = False
        Next
    End Sub

    Private Sub fillKillCheckBox_CheckedChanged(sender As Object, e As EventArgs) Handles fillKillCheckBox.CheckedChanged
        fillKillDelay.Enabled = fillKillCheckBox.Checked
        fillKillBfAPICheckBox.Enabled = fillKillCheckBox.Checked
    End Sub

    Private Sub overrideOddsCheckBox_CheckedChanged(sender As Object, e As EventArgs) Handles overrideOddsCheckBox.CheckedChanged
        overrideBackOddsTB.Enabled = overrideOddsCheckBox.Checked
    End Sub

    Private Sub overrideLayOddsCheckbox_CheckedChanged(sender As Object, e As EventArgs) Handles overrideLayOddsCheckbox.CheckedChanged
        overrideLayOddsTB.Enabled = overrideLayOddsCheckbox.Checked
    End Sub

    ''' <summary>
    ''' A tick offset delay (other than 0) is never shorter than the refresh rate, as a refresh
    ''' rate change keeps it.
    ''' </summary>
    Private Sub tickOffsetDelay_OnValueChanged(sender As Object, e As EventArgs) Handles tickOffsetDelay.OnValueChanged
        If tickOffsetDelay.Value < refreshRate.Value And tickOffsetDelay.Value <> 0 Then tickOffsetDelay.Value = refreshRate.Value
        prevTickOffsetDelay = tickOffsetDelay.Value
    End Sub

    Private Sub refreshRate_KeyUp(sender As Object, e As KeyEventArgs) Handles refreshRate.KeyUp
        If e.KeyCode = Keys.Enter Then setRefreshRate(refreshRate.Value)
    End Sub

    Private Sub autoRefreshTickBox_CheckedChanged(sender As Object, e As EventArgs) Handles autoRefreshTickBox.CheckedChanged
        autoRefresh = autoRefreshTickBox.Checked
        If autoRefresh And Not beingCreated Then requestRefresh()
    End Sub

    ''' <summary>
    ''' Full streaming of this market's prices: the refresh rate box is shown only while prices
    ''' are not fully streamed, and the stream subscription is checked again. Unless the change
    ''' came from Excel, the markets of the coupon follow.
    ''' </summary>
    Private Sub fullStreamCheckBox_CheckedChanged(sender As Object, e As EventArgs) Handles fullStreamCheckBox.CheckedChanged
        fullStreamingEnabled = fullStreamCheckBox.Checked
        refreshRate.Visible = Not fullStreamingEnabled Or Not My.Settings.streamPrices
        If Not IsNothing(label3) Then label3.Visible = refreshRate.Visible
        If applyFullStreamAllCoupon Then
            For Each tp As betfairTabPage In TabControl2.TabPages
                tp.fullStreamingEnabled = fullStreamingEnabled
            Next
        End If
        If Not IsNothing(exchAPI.bfStream) Then exchAPI.bfStream.checkResubRequired()
    End Sub

    Private Sub fullStreamRefreshTimer_Tick(sender As Object, e As EventArgs) Handles fullStreamRefreshTimer.Tick
        If Not fullStreamRefreshReq Then Exit Sub
        fullStreamRefreshReq = False
        requestRefresh()
    End Sub

    ''' <summary>
    ''' The request throttle is one setting for all tabs: a change here is saved and the other
    ''' tabs show it.
    ''' </summary>
    Private Sub throttleUpDown_ValueChanged(sender As Object, e As EventArgs) Handles throttleUpDown.ValueChanged
        If beingCreated OrElse My.Settings.throttleLimit = CInt(throttleUpDown.Value) Then Exit Sub
        My.Settings.throttleLimit = CInt(throttleUpDown.Value)
        RaiseEvent throttleLimitChanged()
    End Sub

    Private Sub altLevelProfitOffsetOpposing_CheckedChanged(sender As Object, e As EventArgs) Handles altLevelProfitOffsetOpposing.CheckedChanged
        My.Settings.altLevelProfitOffsetOpposing = altLevelProfitOffsetOpposing.Checked
        If Not beingCreated Then calcGreenUp()
    End Sub

    Private Sub altLevelProfitTickOffset_OnValueChanged(sender As Object, e As EventArgs) Handles altLevelProfitTickOffset.OnValueChanged
        My.Settings.altLevelProfitTickOffset = CInt(altLevelProfitTickOffset.Value)
        If Not beingCreated Then calcGreenUp()
    End Sub

    Private Sub altLevelProfitVisible_CheckedChanged(sender As Object, e As EventArgs) Handles altLevelProfitVisible.CheckedChanged
        My.Settings.altLevelProfitEnabled = altLevelProfitVisible.Checked
        altCloseAllButton.Visible = altLevelProfitVisible.Checked
    End Sub

#End Region

#Region "Options handed on to the coupon"

    ''' <summary>
    ''' The betting options that the top tab of a coupon hands on to the markets of its coupon,
    ''' as the stop loss panel does with its own: the same control of each coupon tab stands at
    ''' the same place.
    ''' </summary>
    Private Function couponOptionControls() As Control()
        Return {AutoGreenCB, calcTicksAsPercCB, cancelAfterMatchCheckBox, dontWaitOffsetMatchCB, fieldBetEnableFillOrKill, fieldBetEnableStopLoss,
                fieldBetEnableTickOffset, offsetRequestRightClickCB, verifyBetsCheckBox, fillKillDelay, backOffsetUpDown, layOffsetUpDown, tickOffset,
                tickOffsetFillPerc, backOddsInput, oddsInput, stakeInput, overrideBackOddsTB, overrideLayOddsTB}
    End Function

    Private Sub couponOption_Changed(sender As Object, e As EventArgs) Handles AutoGreenCB.CheckedChanged, calcTicksAsPercCB.CheckedChanged,
            cancelAfterMatchCheckBox.CheckedChanged, dontWaitOffsetMatchCB.CheckedChanged, fieldBetEnableFillOrKill.CheckedChanged,
            fieldBetEnableStopLoss.CheckedChanged, fieldBetEnableTickOffset.CheckedChanged, offsetRequestRightClickCB.CheckedChanged,
            verifyBetsCheckBox.CheckedChanged, fillKillDelay.OnValueChanged, backOffsetUpDown.OnValueChanged, layOffsetUpDown.OnValueChanged,
            tickOffset.OnValueChanged, tickOffsetFillPerc.OnValueChanged, backOddsInput.TextChanged, oddsInput.TextChanged, stakeInput.TextChanged,
            overrideBackOddsTB.TextChanged, overrideLayOddsTB.TextChanged
        If beingCreated OrElse Not IsNothing(parentTabPage) OrElse IsNothing(TabControl2) Then Exit Sub
        Dim i As Integer = Array.IndexOf(couponOptionControls(), sender)
        If i = -1 Then Exit Sub
        For Each sub_ As betfairTabPage In TabControl2.TabPages
            Dim target As Control = sub_.couponOptionControls()(i)
            If IsNothing(target) Then Continue For
            If TypeOf sender Is CheckBox Then
                CType(target, CheckBox).Checked = CType(sender, CheckBox).Checked
            ElseIf TypeOf sender Is NumericUpDown Then
                CType(target, NumericUpDown).Value = CType(sender, NumericUpDown).Value
            Else
                target.Text = CType(sender, Control).Text
            End If
        Next
    End Sub

#End Region

#Region "Price history of the runner chart"

    ''' <summary>
    ''' Records the prices of BetsData row r just refreshed for the runner chart: its last price
    ''' matched and total matched at this time, in priceHistory(r), which keeps those of the
    ''' last chartMaxHours hours. A refresh that changes neither adds nothing.
    ''' </summary>
    Public Sub recordChartPrice(ByVal r As Integer, ByVal sp As SelectionPrices)
        Dim n As Integer = BetsData.Rows.Count
        If IsNothing(priceHistory) OrElse priceHistory.Length < n Then ReDim Preserve priceHistory(n - 1)
        If IsNothing(priceHistory(r)) Then priceHistory(r) = New ChartArrayList
        Dim history As ChartArrayList = priceHistory(r)
        Dim now_ As Date = If(historicMarket, historicTickTime, Now)
        If history.Count > 0 Then
            Dim last As chartPrice = history(history.Count - 1)
            If last.price = sp.lastPriceMatched And last.matchedAmount = sp.totalMatched Then Exit Sub
        End If
        history.Add(New chartPrice With {.recordedTime = now_, .price = sp.lastPriceMatched, .matchedAmount = sp.totalMatched, .selectionId = sp.selectionId})
        While history.Count > 0 AndAlso CType(history(0), chartPrice).recordedTime < now_.AddHours(-My.Settings.chartMaxHours)
            history.RemoveAt(0)
        End While
    End Sub

#End Region

#Region "Dutching"

    ''' <summary>
    ''' Works out the dutch of the runners ticked in the "Dutch" column, at their best back
    ''' prices (dutchBackRadio) or best lay prices. dutchProfitInput is the profit wanted on a
    ''' winning dutched runner (back) or on none of them winning (lay) while dutchProfit is set,
    ''' else the total stake. Fills dutchStakes, and for each runner dutchPL (what the dutch makes
    ''' if it wins) and dutchHedge (part of the dutch); dutchOK tells whether the bets can be placed,
    ''' and dutchWarningLabel says why not.
    ''' </summary>
    Public Sub calcDutch()
        Dim n As Integer = BetsData.Rows.Count
        Dim pl(Math.Max(n - 1, 0)) As Decimal
        Dim hedge(Math.Max(n - 1, 0)) As Boolean
        Dim stakes(Math.Max(n - 1, 0)) As Decimal
        Dim odds(Math.Max(n - 1, 0)) As Decimal
        Dim back As Boolean = IsNothing(dutchBackRadio) OrElse dutchBackRadio.Checked
        Dim amount As Decimal = If(IsNothing(dutchProfitInput), 0D, getVal(dutchProfitInput.Text))
        Dim k As Decimal = 0
        Dim warning As String = ""
        dutchTicked = False
        For r As Integer = 0 To n - 1
            Dim ticked As Boolean
            Boolean.TryParse(BetsData.Rows(r)("Dutch").ToString, ticked)
            If Not ticked Then Continue For
            dutchTicked = True
            hedge(r) = True
            odds(r) = getOdds(BetsData.Rows(r)(If(back, "Back Odds 1", "Lay Odds 1")).ToString)
            If odds(r) <= 1 Then
                warning = "No price for " & BetsData.Rows(r)("Selection").ToString
            Else
                k += 1D / odds(r)
            End If
        Next
        If Not dutchTicked Then warning = "No runners ticked to dutch"
        If warning = "" And amount <= 0 Then warning = "Enter the dutch " & If(dutchProfit, "profit", "stake")
        If warning = "" And back And k >= 1 Then warning = "The back prices add up to 100% or more"
        If warning = "" Then
            ' Back: each stake returns the same amount C; lay: each bet's payout stake * odds is C.
            Dim c As Decimal
            If back Then
                c = If(dutchProfit, amount / (1 - k), amount / k)
            Else
                c = amount / k
            End If
            Dim total As Decimal = 0
            For r As Integer = 0 To n - 1
                If hedge(r) Then
                    stakes(r) = Math.Round(c / odds(r), 2)
                    total += stakes(r)
                End If
            Next
            For r As Integer = 0 To n - 1
                If back Then
                    pl(r) = If(hedge(r), stakes(r) * odds(r), 0) - total
                Else
                    pl(r) = total - If(hedge(r), stakes(r) * odds(r), 0)
                End If
            Next
        End If
        dutchPL = pl
        dutchHedge = hedge
        dutchStakes = stakes
        dutchOK = (warning = "")
        dutchWarning = warning
        If Not IsNothing(dutchWarningLabel) Then dutchWarningLabel.Text = warning
    End Sub

    Private dutchWarning As String = ""

    ''' <summary>
    ''' The stakes of the dutch calcDutch worked out last, by row of BetsData.
    ''' </summary>
    Public dutchStakes() As Decimal

    ''' <summary>
    ''' Places the dutch: one bet on each ticked runner at its best price, in one request. With
    ''' Verify bets ticked the user is asked first. Returns the results, or Nothing when nothing
    ''' was sent or the bets went in the background.
    ''' </summary>
    Public Function placeDutchBets(ByVal runInBackground As Boolean) As MultiBetResults
        calcDutch()
        If Not dutchOK Then
            MsgBox("Cannot place the dutch: " & dutchWarning, MsgBoxStyle.SystemModal)
            Return Nothing
        End If
        Dim back As Boolean = IsNothing(dutchBackRadio) OrElse dutchBackRadio.Checked
        Dim rows As New List(Of Integer)
        For r As Integer = 0 To BetsData.Rows.Count - 1
            If dutchHedge(r) Then rows.Add(r)
        Next
        Dim n As Integer = rows.Count
        Dim reasons(n - 1), marketIds(n - 1), subMarkets(n - 1), selecIds(n - 1), names(n - 1), types(n - 1), oddsArr(n - 1), stakes(n - 1) As String
        Dim summary As String = ""
        For i As Integer = 0 To n - 1
            Dim row As DataRow = BetsData.Rows(rows(i))
            reasons(i) = "Dutch"
            marketIds(i) = row("MarketId").ToString
            subMarkets(i) = row("SubMarket").ToString
            selecIds(i) = row("SelectionId").ToString
            names(i) = row("Selection").ToString
            types(i) = If(back, "B", "L")
            oddsArr(i) = getOdds(row(If(back, "Back Odds 1", "Lay Odds 1")).ToString).ToString(Globalization.CultureInfo.InvariantCulture)
            stakes(i) = dutchStakes(rows(i)).ToString("0.00", Globalization.CultureInfo.InvariantCulture)
            summary &= names(i) & " " & currencySymbol & stakes(i) & " @ " & oddsArr(i) & ControlChars.Lf
        Next
        If verifyBetsCheckBox.Checked Then
            If MsgBox(summary & "Place bets?", MsgBoxStyle.YesNo Or MsgBoxStyle.SystemModal, If(back, "Back dutch", "Lay dutch")) <> MsgBoxResult.Yes Then Return Nothing
        End If
        dutchBetPlaced = True
        Return multiBet(reasons, marketIds, subMarkets, selecIds, names, types, oddsArr, stakes, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing,
                        "Last action: " & If(back, "Backed", "Layed") & " dutch of " & n & " runners", False, Nothing, Nothing, runInBackground)
    End Function

    Private Sub PlaceDutchBetButton_Click(sender As Object, e As EventArgs) Handles PlaceDutchBetButton.Click
        placeDutchBets(True)
    End Sub

    ''' <summary>
    ''' A change of side or amount shows the dutch worked out again on the grid.
    ''' </summary>
    Private Sub dutchOption_Changed(sender As Object, e As EventArgs) Handles dutchBackRadio.CheckedChanged, dutchProfitInput.TextChanged
        If beingCreated Then Exit Sub
        calcDutch()
        If Not IsNothing(gridInterface) Then gridInterface.refreshCells()
    End Sub

    ''' <summary>
    ''' A click on a runner's dutch tick ticks or unticks it, and the dutch is worked out again.
    ''' </summary>
    Public Sub dutchClick(ByVal r As Integer)
        BetsData.Rows(r)("Dutch") = Not CBool(BetsData.Rows(r)("Dutch"))
        dutchOption_Changed(Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' The amount of the dutch is the profit wanted or the total stake: a click on its label
    ''' switches between them.
    ''' </summary>
    Private Sub dutchLabel_Click(sender As Object, e As EventArgs) Handles dutchLabel.Click
        dutchProfit = Not dutchProfit
        dutchLabel.Text = If(dutchProfit, "Profit", "Stake")
        dutchOption_Changed(sender, e)
    End Sub

    ''' <summary>
    ''' Bookmaking: every runner with a lay price ticked to lay as a dutch, shown on the dutching
    ''' page of the options.
    ''' </summary>
    Public Sub startBookmaking()
        For Each row As DataRow In BetsData.Rows
            row("Dutch") = (getOdds(row("Lay Odds 1").ToString) > 1).ToString
        Next
        dutchLayRadio.Checked = True
        For Each page As TabPage In masterTopRightPanel.TabPages
            If page.Text = "Dutching" Then masterTopRightPanel.SelectedTab = page
        Next
        mainTopPanel.Visible = True
        dutchOption_Changed(Nothing, Nothing)
    End Sub

#End Region

#Region "Field bets, favourites and the bets manager"

    ''' <summary>
    ''' The "Cancel after match" option of the field bets.
    ''' </summary>
    Public Property cancelAfterMatch As Boolean
        Get
            Return cancelAfterMatchCheckBox.Checked
        End Get
        Set(value As Boolean)
            cancelAfterMatchCheckBox.Checked = value
        End Set
    End Property

    ''' <summary>
    ''' Sets the request throttle of all tabs, as their throttle boxes do.
    ''' </summary>
    Public Shared Sub setThrottleLimit(ByVal limit As Integer)
        My.Settings.throttleLimit = Math.Max(0, limit)
        RaiseEvent throttleLimitChanged()
    End Sub

    ''' <summary>
    ''' The price charts of all the market's runners, as the ladder's charts button shows them.
    ''' </summary>
    Public Sub showMarketCharts()
        ladderChartsButton_Click(Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' Lays the field at the lay odds and stake of the options, as the back field button backs it.
    ''' </summary>
    Private Sub button1_Click(sender As Object, e As EventArgs) Handles button1.Click
        layField(oddsInput.Text, stakeInput.Text, verifyBetsCheckBox.Checked, 0, If(fieldBetEnableTickOffset.Checked, CInt(tickOffset.Value), 0),
                 If(fieldBetEnableFillOrKill.Checked, -1D, -2D), True)
    End Sub

    ''' <summary>
    ''' Adds the market the tab shows to its favourites, the quick pick list, from which a click
    ''' opens it again.
    ''' </summary>
    Private Sub marketFavsButton_Click(sender As Object, e As EventArgs) Handles marketFavsButton.Click
        If IsNothing(currentMarketNode) Then Exit Sub
        For Each nde As eventTreeNode In quickPickList.Items
            If nde.bfEvent.eventId = currentMarketNode.bfEvent.eventId Then Exit Sub
        Next
        quickPickList.addMarket(currentMarketNode)
        checkQuickPickList(currentMarketId)
    End Sub

    ''' <summary>
    ''' The bet of the bets manager's row at the pointer: its ref, status and selection.
    ''' </summary>
    Private Function betsManGridRowAt(ByVal e As MouseEventArgs, ByRef ref As String, ByRef status As String, ByRef selection As String) As Boolean
        Dim hit As DataGridView.HitTestInfo = betsManGrid.HitTest(e.X, e.Y)
        If hit.RowIndex < 0 Then Return False
        Dim row As DataGridViewRow = betsManGrid.Rows(hit.RowIndex)
        Dim cell As Func(Of String, String) = Function(col) If(betsManGrid.Columns.Contains(col), Convert.ToString(row.Cells(col).Value), "")
        ref = cell("BetRef")
        status = cell("Status")
        selection = cell("Selection")
        Return ref <> ""
    End Function

    ''' <summary>
    ''' A right click on an unmatched bet of the bets manager cancels it.
    ''' </summary>
    Private Sub betsManGrid_MouseDown(sender As Object, e As MouseEventArgs) Handles betsManGrid.MouseDown
        If e.Button <> MouseButtons.Right Then Exit Sub
        Dim ref As String = "", status As String = "", selection As String = ""
        If Not betsManGridRowAt(e, ref, status, selection) OrElse status <> "U" Then Exit Sub
        cancelBetByRef(ref, "Bets manager", False, Nothing)
    End Sub

    ''' <summary>
    ''' A click on an unmatched bet of the bets manager opens the unmatched bets of its
    ''' selection, where their odds and stakes can be changed.
    ''' </summary>
    Private Sub betsManGrid_MouseClick(sender As Object, e As MouseEventArgs) Handles betsManGrid.MouseClick
        If e.Button <> MouseButtons.Left Then Exit Sub
        Dim ref As String = "", status As String = "", selection As String = ""
        If Not betsManGridRowAt(e, ref, status, selection) OrElse status <> "U" Then Exit Sub
        Dim f As New UnmatchedBets(Me)
        f.selecName = selection
        f.Location = Cursor.Position
        f.Show()
    End Sub

#End Region

#Region "Drawing of the panels"

    ''' <summary>
    ''' A click on the header of a coupon's market selects that market of the coupon.
    ''' </summary>
    Private Sub pricesHeaderPanel_Click(sender As Object, e As EventArgs) Handles pricesHeaderPanel.Click
        If Not IsNothing(gridInterface) And betfairInterfaceType = 0 Then gridInterface.selectCouponMarket(False)
    End Sub

    ''' <summary>
    ''' The space about the grids takes the grid interface's back colour.
    ''' </summary>
    Private Sub pricesPanelTableLayoutPanel_Paint(sender As Object, e As PaintEventArgs) Handles pricesPanelTableLayoutPanel.Paint
        e.Graphics.Clear(My.Settings.gridInterfaceBackColor)
    End Sub

    ''' <summary>
    ''' The caption of the quick pick list in the quick pick colours.
    ''' </summary>
    Private Sub quickPickPanel_Paint(sender As Object, e As PaintEventArgs) Handles quickPickPanel.Paint
        Dim size As SizeF = e.Graphics.MeasureString(quickPickPanel.Text, quickPickPanel.Font)
        Using backBrush As New SolidBrush(My.Settings.quickPickBackColor), foreBrush As New SolidBrush(My.Settings.quickPickForeColor)
            e.Graphics.FillRectangle(backBrush, 6, 0, size.Width + 2, size.Height)
            e.Graphics.DrawString(quickPickPanel.Text, quickPickPanel.Font, foreBrush, 7, 0)
        End Using
    End Sub

    ''' <summary>
    ''' A tab of the betting options in the betting options colours, the selected one plain and
    ''' the others lighter, as the tab control draws its own.
    ''' </summary>
    Private Sub masterTopRightPanel_DrawItem(sender As Object, e As DrawItemEventArgs) Handles masterTopRightPanel.DrawItem
        Dim back As Color = My.Settings.bettingOptionsBackColor
        If masterTopRightPanel.SelectedIndex <> e.Index Then back = ControlPaint.Light(back, 0.8)
        Using backBrush As New SolidBrush(back), foreBrush As New SolidBrush(My.Settings.bettingOptionsForeColor)
            e.Graphics.FillRectangle(backBrush, e.Bounds)
            e.Graphics.DrawString(masterTopRightPanel.TabPages(e.Index).Text, e.Font, foreBrush, e.Bounds)
        End Using
    End Sub

    Private Sub selectMarketBottomPanel2_Resize(sender As Object, e As EventArgs) Handles selectMarketBottomPanel2.Resize
        selectMarketBottomPanel2.Invalidate()
    End Sub

#End Region

#Region "Silks and web view"

    ''' <summary>
    ''' Loads the market's silks again (off the UI thread) and shows them.
    ''' </summary>
    Private Sub refreshSilksTimer_Tick(sender As Object, e As EventArgs) Handles refreshSilksTimer.Tick
        refreshSilksTimer.Enabled = False
        Dim m As Market = marketDetails
        Dim id As String = currentMarketId
        If IsNothing(m) Then Exit Sub
        ThreadPool.QueueUserWorkItem(Sub()
                                         Try
                                             Dim s As New RefreshSilks(m)
                                             BeginInvoke(New MethodInvoker(Sub()
                                                                               refreshSilksObj = s
                                                                               getSilks(id)
                                                                           End Sub))
                                         Catch ex As Exception
                                             logDiagnostic(Me, "refreshSilksTimer:" & ex.ToString)
                                         End Try
                                     End Sub)
    End Sub

    Private Sub webView2_NavigationCompleted(sender As Object, e As Microsoft.Web.WebView2.Core.CoreWebView2NavigationCompletedEventArgs) Handles webView2.NavigationCompleted
        If Not e.IsSuccess Then logDiagnostic(Me, "Web page not loaded: " & e.WebErrorStatus.ToString)
    End Sub

#End Region

End Class
