' Turns grid interaction into betting requests and keeps per-row stake and odds data in step with
' them, all through the shared BetsData table. ClickPrices reads the clicked row's price ladder
' and picks odds from the clicked column. It then applies overrides, tick offsets or a one-tick
' reversal, and passes the result, with a stake sized by calcStake, to backLaySelection.
' checkLayToBackBetResults runs against the bet IDs left in lastLayToBackBetIds. Once every one of
' those bets is fully matched, it reduces them to a single equivalent odds value in
' layToBackMatchedOdds, then clears the IDs. StakeChanged copies edited stake text boxes back into
' BetsData.
Imports System.Runtime.InteropServices
Imports Betting_Assistant.JsonClass
Imports grArb
Imports grIrem
Imports GrussRecordIRemote

Partial Public Class betfairTabPage
    Inherits TabPage

    ''' <summary>
    ''' The code relies on isFullyMatched leaving each bet's odds and stake in oddsA/avStakeA. If
    ''' any bet is not yet fully matched, nothing is written and the IDs are kept, so a later call
    ''' can try again. All exceptions are swallowed.
    ''' </summary>
    Private Sub checkLayToBackBetResults()

        Try
            Dim a, b As Integer
            Dim oddsA, avStakeA, oddsB, avStakeB, totStakesB, maxProfit, profit, profitIfSuccess, layToBackOdds As Decimal

            Dim fullyMatched As Boolean

            fullyMatched = True
            If Not IsNothing(lastLayToBackBetIds) Then
                For a = 0 To lastLayToBackBetIds.Length - 1
                    If isFullyMatched(lastLayToBackBetIds(a), oddsA, avStakeA) Then
                        ' profitIfSuccess ends up as the total matched stake across all bets,
                        ' which is the numerator of the equivalent odds.
                        profitIfSuccess += avStakeA
                    Else
                        fullyMatched = False
                    End If
                Next
                If fullyMatched Then
                    For a = 0 To lastLayToBackBetIds.Length - 1
                        isFullyMatched(lastLayToBackBetIds(a), oddsA, avStakeA)
                        totStakesB = 0
                        For b = 0 To lastLayToBackBetIds.Length - 1
                            If b <> a Then
                                isFullyMatched(lastLayToBackBetIds(b), oddsB, avStakeB)
                                totStakesB += avStakeB
                            End If
                        Next
                        ' Profit if selection a wins is its winnings minus the stakes lost on
                        ' every other bet. Take bets of 10 at 3.0 and 5 at 4.0: bet 0 gives
                        ' 2*10-5=15 and bet 1 gives 3*5-10=5.
                        profit = (oddsA - 1) * avStakeA - totStakesB
                        ' maxProfit starts at zero, so only a positive profit sets it, and the
                        ' division below never divides by zero. If no profit is positive,
                        ' layToBackOdds stays 0. In the example, 1+15/15 gives 2.000.
                        If profit > maxProfit Then
                            maxProfit = profit
                            layToBackOdds = Math.Round(1 + (profitIfSuccess / maxProfit), 3)
                        End If
                    Next
                    ' Clearing the IDs makes the result get computed only once per set of bets.
                    lastLayToBackBetIds = Nothing
                    ' layToBackMatchedOdds is indexed by row position, so it needs at least as
                    ' many entries as BetsData has rows. Only the row whose selectionId matches
                    ' lastLayToBackSelecId gets the odds; every other row is reset to 0.
                    For a = 0 To BetsData.Rows.Count - 1
                        If BetsData.Rows(a)("selectionId").ToString = lastLayToBackSelecId Then
                            layToBackMatchedOdds(a) = layToBackOdds
                        Else
                            layToBackMatchedOdds(a) = 0
                        End If
                    Next
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Forwards to the grid; ClickPrices passes backLaySelection's return value minus one as
    ''' inplayDel.
    ''' </summary>
    Private Sub hiliteClick(ByVal colName As String, ByVal r As Integer, ByVal inplayDel As Integer)
        gridInterface.grid.hiliteClick(colName, r, inplayDel)
    End Sub

    ' Procedure to handle clicks on main grid
    Public Sub ClickPrices(ByVal colName As String, ByVal r As Integer, ByVal rightClick As Boolean)

        Try
            Dim ticksStr3() As String = New String(2) {}
            Dim ticksStr2() As String = New String(2) {}
            Dim p, j As Integer
            Dim sendOdds, sendOddsS, cust As String
            Dim lastTicks As String
            Dim overrideStakes, altDown, reverse As Boolean

            ' Alt flips the bet to the opposite side. Shift+Alt together also sets reverse, which
            ' moves the price by exactly one tick instead of applying the configured offset. Both
            ' are ignored unless the gridAltReverseOdds setting is on.
            altDown = (Control.ModifierKeys And Keys.Alt) = Keys.Alt
            reverse = (Control.ModifierKeys And Keys.Shift) = Keys.Shift And (Control.ModifierKeys And Keys.Alt) = Keys.Alt
            If My.Settings.gridAltReverseOdds = False Then
                altDown = False
                reverse = False
            End If
            ' Rows marked for dutching are refused here, so no single-price bet is placed on them.
            If BetsData.Rows(r)("Dutch") Then
                MsgBox("Dutching Is selected. Please untick the dutch option And try again.", MsgBoxStyle.SystemModal)
                Exit Sub
            End If

            sendOdds = ""
            ticksStr3(0) = BetsData.Rows(r)("Back Odds 3").ToString
            ticksStr3(1) = BetsData.Rows(r)("Back Odds 2").ToString
            ticksStr3(2) = BetsData.Rows(r)("Back Odds 1").ToString
            ticksStr2(0) = BetsData.Rows(r)("Lay Odds 1").ToString
            ticksStr2(1) = BetsData.Rows(r)("Lay Odds 2").ToString
            ticksStr2(2) = BetsData.Rows(r)("Lay Odds 3").ToString
            ' Snapshot of the six ladder prices as "~b3|b2|b1|l1|l2|l3~", appended to the request
            ' description to record what the grid showed at click time.
            lastTicks = "~" + ticksStr3(0) + "|" + ticksStr3(1) + "|" + ticksStr3(2) + "|" + ticksStr2(0) + "|" + ticksStr2(1) + "|" + ticksStr2(2) + "~"
            Select Case colName
                Case "alt back stake"
                    sendOdds = BetsData.Rows(r)("Back Odds 1").ToString
                Case "alt lay stake"
                    sendOdds = BetsData.Rows(r)("Lay Odds 1").ToString
                Case "back odds 3"
                    sendOdds = (BetsData.Rows(r)("Back Odds 3").ToString)
                Case "back odds 2"
                    sendOdds = (BetsData.Rows(r)("Back Odds 2").ToString)
                Case "back odds 1"
                    sendOdds = (BetsData.Rows(r)("Back Odds 1").ToString)
                Case "lay odds 1"
                    sendOdds = (BetsData.Rows(r)("Lay Odds 1").ToString)
                Case "lay odds 2"
                    sendOdds = (BetsData.Rows(r)("Lay Odds 2").ToString)
                Case "lay odds 3"
                    sendOdds = (BetsData.Rows(r)("Lay Odds 3").ToString)
                Case "lay @ 1000"
                    sendOdds = "1000"
            End Select
            ' A cell may hold more text after a line feed, so only the part before the first vbLf
            ' is used as odds. An empty cell becomes "0", which is replaced by a limit price
            ' further down.
            If sendOdds <> "" Then
                j = InStr(sendOdds, vbLf)
                If j <> 0 Then sendOddsS = Mid(sendOdds, 1, j - 1) Else sendOddsS = sendOdds
            Else
                sendOddsS = "0"
            End If
            ' Back columns. A plain click uses the back override. A reversed click (Reverse bet,
            ' right click or Alt) becomes a lay, so it takes the lay override instead. When either
            ' override applies, offsets are skipped.
            If Mid(colName, 1, 4) = "back" Or Mid(colName, 1, 7) = "alt bac" Then
                overrideStakes = False
                If overrideOddsCheckBox.Checked And Not BetsData.Rows(r)("Reverse bet") And Not rightClick And Not altDown Then
                    sendOddsS = overrideBackOddsTB.Text
                    overrideStakes = True
                End If
                If overrideLayOddsCheckbox.Checked And (BetsData.Rows(r)("Reverse bet") Or rightClick Or altDown) Then
                    sendOddsS = overrideLayOddsTB.Text
                    overrideStakes = True
                End If
                ' And binds tighter than Or. Offsets therefore apply always when
                ' offsetRequestRightClickCB is unchecked, and only on right click when it is
                ' checked.
                If Not overrideStakes AndAlso (Not offsetRequestRightClickCB.Checked Or offsetRequestRightClickCB.Checked And rightClick) Then
                    If Not BetsData.Rows(r)("Reverse bet") And Not altDown And Not rightClick Then
                        ' A negative offset is applied as minusTicks of its absolute value. For
                        ' example, -2 on 2.0 asks for two ticks below 2.0.
                        If backOffsetUpDown.Value >= 0 Then sendOddsS = addTicks(getVal(sendOddsS), backOffsetUpDown.Value, False).ToString Else sendOddsS = minusTicks(getVal(sendOddsS), Math.Abs(backOffsetUpDown.Value), False).ToString
                    Else
                        ' Shift+Alt reversal of a back price into a lay goes one tick up.
                        If reverse And altDown Then
                            sendOddsS = addTicks(getVal(sendOddsS), 1, False)
                        Else
                            If layOffsetUpDown.Value >= 0 Then sendOddsS = addTicks(getVal(sendOddsS), layOffsetUpDown.Value, False).ToString Else sendOddsS = minusTicks(getVal(sendOddsS), Math.Abs(layOffsetUpDown.Value), False).ToString
                        End If
                    End If
                End If
            Else
                ' Lay columns mirror the back branch with the roles of the two overrides and the
                ' two offsets swapped.
                overrideStakes = False
                If overrideLayOddsCheckbox.Checked And Not BetsData.Rows(r)("Reverse bet") And Not rightClick And Not altDown Then
                    sendOddsS = overrideLayOddsTB.Text
                    overrideStakes = True
                End If
                If overrideOddsCheckBox.Checked And (BetsData.Rows(r)("Reverse bet") Or rightClick Or altDown) Then
                    sendOddsS = overrideBackOddsTB.Text
                    overrideStakes = True
                End If
                If Not overrideStakes AndAlso (Not offsetRequestRightClickCB.Checked Or offsetRequestRightClickCB.Checked And rightClick) Then
                    If Not BetsData.Rows(r)("Reverse bet") And Not altDown And Not rightClick Then
                        If layOffsetUpDown.Value >= 0 Then sendOddsS = addTicks(getVal(sendOddsS), layOffsetUpDown.Value, False).ToString Else sendOddsS = minusTicks(getVal(sendOddsS), Math.Abs(layOffsetUpDown.Value), False).ToString
                    Else
                        If reverse And altDown Then
                            ' Shift+Alt reversal of a lay price into a back goes one tick down.
                            sendOddsS = minusTicks(getVal(sendOddsS), 1, False)
                        Else
                            If backOffsetUpDown.Value >= 0 Then sendOddsS = addTicks(getVal(sendOddsS), backOffsetUpDown.Value, False).ToString Else sendOddsS = minusTicks(getVal(sendOddsS), Math.Abs(backOffsetUpDown.Value), False).ToString
                        End If
                    End If
                End If
            End If
            If colName = "lay @ 1000" Then
                If layAt1000Enabled Then
                    ' Fixed odds of 1000 and the fixed layAt1000Stake are used, bypassing
                    ' calcStake; this only happens when layAt1000Enabled is set.
                    backLaySelection("Standard grid clicked", r, "L", "1000", layAt1000Stake, False, False, False, False, True, False, False, -1D, -1, -1, False, False, False, mirrorUserName(0) <> "", 0D, False, 0D, False, False, Nothing, "", False, "", 0, False, False, -1, False)
                Else
                    MsgBox("This option Is disabled because it's just too dangerous!" + vbLf + "It was included to accommodate a user's request." + vbLf + "If you want to use it then email the author.", MsgBoxStyle.SystemModal)
                End If
            ElseIf colName = "alt back stake" Or colName = "alt lay stake" Then
                If colName = "alt back stake" Then
                    ' Alt stake columns take their stake straight from settings without calcStake,
                    ' but still use the offset-adjusted odds.
                    backLaySelection("Standard grid clicked", r, "B", sendOddsS, My.Settings.altBackStake.ToString, False, False, False, False, True, False, False, -1D, -1, -1, False, False, False, mirrorUserName(0) <> "", 0D, False, 0D, False, False, Nothing, "", False, "", 0, False, False, -1, False)
                Else
                    backLaySelection("Standard grid clicked", r, "L", sendOddsS, My.Settings.altLayStake.ToString, False, False, False, False, True, False, False, -1D, -1, -1, False, False, False, mirrorUserName(0) <> "", 0D, False, 0D, False, False, Nothing, "", False, "", 0, False, False, -1, False)
                End If
            ElseIf Mid(colName, 1, 6) = "custom" Then
                processCustomColClick(r, colName, rightClick)
            Else
                If rightClick = True Then cust = "right button" Else cust = "left button"
                ' The column decides the side, and reversal flips it. Zero odds become the price
                ' limits: 1.01 (0.1 on binary markets) for a lay, and 1000 (99.9 on binary
                ' markets) for a back.
                If Mid(colName, 1, 4) = "back" Then
                    If BetsData.Rows(r)("Reverse bet") Or rightClick Or altDown Then
                        If sendOddsS = "0" And Not binaryMarket Then sendOddsS = "1.01"
                        If sendOddsS = "0" And binaryMarket Then sendOddsS = "0.1"
                        p = backLaySelection("Standard grid clicked - " + cust + lastTicks, r, "L", sendOddsS, calcStake("L", getVal(sendOddsS), getVal(BetsData.Rows(r)("Lay Stake").ToString)), False, False, True, False, True, False, False, -1D, -1, -1, False, False, False, mirrorUserName(0) <> "", 0D, False, 0D, False, False, Nothing, "", False, "", 0, False, False, -1, False)
                        ' A nonzero return from backLaySelection counts as True and triggers the
                        ' highlight.
                        If p Then hiliteClick(colName, r, p - 1)
                    Else
                        If sendOddsS = "0" And Not binaryMarket Then sendOddsS = "1000"
                        If sendOddsS = "0" And binaryMarket Then sendOddsS = "99.9"
                        p = backLaySelection("Standard grid clicked - " + cust + lastTicks, r, "B", sendOddsS, calcStake("B", getVal(sendOddsS), getVal(BetsData.Rows(r)("Back Stake").ToString)), False, False, True, False, True, False, False, -1D, -1, -1, False, False, False, mirrorUserName(0) <> "", 0D, False, 0D, False, False, Nothing, "", False, "", 0, False, False, -1, False)
                        If p Then hiliteClick(colName, r, p - 1)
                    End If
                Else
                    If BetsData.Rows(r)("Reverse bet") Or rightClick Or altDown Then
                        If sendOddsS = "0" And Not binaryMarket Then sendOddsS = "1000"
                        If sendOddsS = "0" And binaryMarket Then sendOddsS = "99.9"
                        p = backLaySelection("Standard grid clicked - " + cust + lastTicks, r, "B", sendOddsS, calcStake("B", getVal(sendOddsS), getVal(BetsData.Rows(r)("Back Stake").ToString)), False, False, True, False, True, False, False, -1D, -1, -1, False, False, False, mirrorUserName(0) <> "", 0D, False, 0D, False, False, Nothing, "", False, "", 0, False, False, -1, False)
                        If p Then hiliteClick(colName, r, p - 1)
                    Else
                        If sendOddsS = "0" And Not binaryMarket Then sendOddsS = "1.01"
                        If sendOddsS = "0" And binaryMarket Then sendOddsS = "0.1"
                        p = backLaySelection("Standard grid clicked - " + cust + lastTicks, r, "L", sendOddsS, calcStake("L", getVal(sendOddsS), getVal(BetsData.Rows(r)("Lay Stake").ToString)), False, False, True, False, True, False, False, -1D, -1, -1, False, False, False, mirrorUserName(0) <> "", 0D, False, 0D, False, False, Nothing, "", False, "", 0, False, False, -1, False)
                        If p Then hiliteClick(colName, r, p - 1)
                    End If
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Only lay stakes are transformed. Back stakes, unknown bid types and unknown modes pass the
    ''' stake through unchanged or give the default 0.
    ''' </summary>
    Public Function calcStake(bidType As String, odds As Decimal, stake As Decimal) As Decimal

        Try
            Dim stakingMethod As Integer
            stakingMethod = stakingMode
            ' Line markets always use the stake as entered.
            If lineMarket Then stakingMethod = 0
            Select Case bidType
                Case "B"
                    calcStake = stake
                Case "L"
                    Select Case stakingMethod
                        Case 0
                            calcStake = stake
                        Case 1
                            If odds <> 0 Then
                                ' Mode 1 divides by (odds-1): 10 at odds 3 gives 5.00. Odds of
                                ' exactly 1 cause a Decimal division by zero, which the Catch
                                ' turns into 0.
                                calcStake = Math.Round((stake) / (odds - 1), 2)
                            Else
                                calcStake = 0
                            End If
                        Case 2
                            If odds <> 0 Then
                                ' Mode 2 divides by the odds: 10 at odds 3 gives 3.33.
                                calcStake = Math.Round((stake) / odds, 2)
                            Else
                                calcStake = 0
                            End If
                    End Select
            End Select
        Catch ex As Exception
            calcStake = 0
        End Try
    End Function

    Private Sub StakeChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)

        Try
            Dim t As TextBox
            Dim c() As String
            Dim r As Integer
            t = CType(sender, TextBox)
            ' The sender's name is split on "_": the part before gives the column and the part
            ' after gives the row, as in "BackStake_3". Any prefix other than "BackStake" writes
            ' the Lay Stake column. A name without "_" throws, and the error is silently ignored.
            c = Split(sender.name, "_")
            r = getVal(c(1))
            If c(0) = "BackStake" Then
                BetsData.Rows(r)("Back Stake") = getVal(t.Text)
            Else
                BetsData.Rows(r)("Lay Stake") = getVal(t.Text)
            End If
        Catch ex As Exception
        End Try
    End Sub

End Class
