' Works out, for each row in BetsData, a single bet that would even the book's profit across every
' selection. It writes a primary suggestion at the current best price and an alternative at a
' tick-shifted price into the LevelProfit* and AltLevelProfit* columns. Markets that do not have
' exactly one winner, Asian markets and grids showing the custom green-up column are passed to
' calcGreenUpIndividual instead. The routine scans each row's Liability for the key positions,
' then lays rows above the lowest non-negative position and backs the others. Two override passes
' handle books where all rows but one share a position. It finishes by refreshing the projected
' position for prevRow through showFuturePosition.
Partial Public Class betfairTabPage
    Inherits TabPage
#Region "Properties"
#End Region

#Region "Routine"

    ''' <summary>
    ''' Calculates and displays the level profit stakes on all rows of the grid
    ''' </summary>
    ''' <remarks></remarks>
    Sub calcGreenUp()
        ' After the first loop, minLiab holds the most negative liability, or 0 if none is
        ' negative. maxLiab holds the smallest non-negative liability, with 10000000 meaning none
        ' was found. posLiab holds the largest non-negative liability. minLosingLiab and
        ' maxGainLiab hold the overall minimum and maximum.
        Dim i As Integer, stake As Decimal, odds As Decimal, prevailingPrice As Decimal, p As Decimal, minLiab As Decimal, maxLiab As Decimal, posLiab As Decimal, maxGainLiab As Decimal, minLosingLiab As Decimal, maxGainCount As Integer, maxLosingCount As Integer, liab As Decimal, liabArray() As Decimal
        Try
            If showPlaceMarketSelected Then Exit Sub 'doesnt go here anyway
            ' Comparison binds tighter than Not in VB, so Not applies to numberOfWinners = 1 as a
            ' whole, and any market without exactly one winner is delegated.
            If Not marketDetails.numberOfWinners = 1 Or asianMarket Or Me.gridInterface.grid.greenUpCustomColumnVisible Then
                'if customcolumn showing green up then use the calcGreenUpIndividual method
                Me.calcGreenUpIndividual()
                Exit Sub 'required so not to run level profit code below
            End If
            ' One slot per row. With no rows the upper bound is -1, which yields an empty array,
            ' and every loop below runs zero times.
            ReDim liabArray(BetsData.Rows.Count - 1)
            minLiab = 0
            maxLiab = 10000000
            posLiab = 0
            minLosingLiab = 10000000
            maxGainLiab = -10000000
            For i = 0 To BetsData.Rows.Count - 1
                liab = getVal(BetsData.Rows(i)("Liability").ToString)

                ' When figures are shown net, positive liabilities are grossed up for commission:
                ' with commissionRate 5, a net 95 becomes 95 * 100 / 95 = 100. Zero and negative
                ' values are kept unchanged.
                If nettProfitAndLoss And liab > 0 Then
                    liabArray(i) = liab * (100 / (100 - commissionRate))
                Else
                    liabArray(i) = liab
                End If

                prevailingPrice = getRealOdds(BetsData.Rows(i)("Lay Odds 1").ToString)
                If liab < minLiab Then minLiab = liab
                If liab >= 0 And liab < maxLiab Then maxLiab = liab
                If liab >= 0 And liab > posLiab Then posLiab = liab
                If liab < minLosingLiab Then minLosingLiab = liab
                If liab > maxGainLiab Then maxGainLiab = liab
            Next

            'for those who always want the highest negative liability price as the one to offset the losing positions
            If minLosingLiab < 0 And maxGainLiab < 0 Then
                ' Reached only when every row is negative. maxLiab takes the deepest loss and
                ' posLiab the smallest loss, so the sentinel is replaced and the later loops have
                ' a real baseline.
                maxLiab = minLosingLiab
                posLiab = maxGainLiab
            End If

            ' Sorted ascending before being handed to getNextLowest, which only the primary back
            ' branch uses, for a row whose liability equals maxLiab.
            Array.Sort(Of Decimal)(liabArray)

            ' The counts compare raw liabilities, so they must run before maxLiab and posLiab are
            ' grossed up on the next lines. After that scaling, positive thresholds would no
            ' longer equal the unscaled row values.
            maxGainCount = 0
            maxLosingCount = 0
            For i = 0 To BetsData.Rows.Count - 1
                liab = getVal(BetsData.Rows(i)("Liability").ToString)
                If liab = posLiab Then maxGainCount += 1
                If liab = maxLiab Then maxLosingCount += 1
            Next

            ' The thresholds are scaled like the row values in the main loop so comparisons there
            ' stay like-for-like. The sentinel is excluded so it keeps its meaning, and minLiab is
            ' never scaled because it is never positive.
            If maxLiab > 0 And maxLiab < 10000000 And nettProfitAndLoss Then maxLiab = maxLiab * (100 / (100 - commissionRate))
            If posLiab > 0 And posLiab < 10000000 And nettProfitAndLoss Then posLiab = posLiab * (100 / (100 - commissionRate))

            ' Each row receives a primary and an alternative suggestion here. The two override
            ' blocks later in the same iteration may overwrite them.
            For i = 0 To BetsData.Rows.Count - 1

                ' liab is rebuilt with the same commission gross-up as liabArray so it can be
                ' compared with the scaled maxLiab and posLiab.
                If getVal(BetsData.Rows(i)("Liability").ToString) > 0 Then
                    If nettProfitAndLoss Then
                        liab = getVal(BetsData.Rows(i)("Liability").ToString) * (100 / (100 - commissionRate))
                    Else
                        liab = getVal(BetsData.Rows(i)("Liability").ToString)
                    End If
                Else
                    liab = getVal(BetsData.Rows(i)("Liability").ToString)
                End If
                ' And binds tighter than Or, so this reads liab > maxLiab Or (liab = maxLiab And
                ' minLiab <> 0 And minLiab <> liab). A row is laid when it sits above the lowest
                ' non-negative position, or equals it while some row is in loss; every other row
                ' takes the back branch.
                If liab > maxLiab Or (liab = maxLiab And minLiab <> 0) And minLiab <> liab Then

                    odds = getRealOdds(BetsData.Rows(i)("Lay Odds 1").ToString)
                    If odds <> 0 Then
                        If minLiab <> 0 Then
                            ' With losing rows present, the lay levels everything to zero. For
                            ' example, liab 100, minLiab -50 and lay odds 3 give (100 + 50) / 3 =
                            ' 50; the lay costs 100 if the row wins and adds 50 to the rows at -50
                            ' if it loses. Lay stakes are rounded down.
                            stake = RoundDown((liab + Math.Abs(minLiab)) / odds, 2)
                        Else
                            ' With no losing rows, the lay brings this row down to maxLiab's
                            ' level. Liabilities 100 and 40 at lay odds 4 give (100 - 40) / 4 =
                            ' 15, leaving 55 either way: 100 - 45 or 40 + 15.
                            stake = RoundDown((liab - maxLiab) / odds, 2)
                        End If
                        BetsData.Rows(i)("LevelProfitStake") = stake
                        BetsData.Rows(i)("LevelProfitOdds") = odds.ToString
                        BetsData.Rows(i)("LevelProfitBetType") = "L"
                    Else
                        ' A zero price gives a zero stake instead of a division by zero, and
                        ' LevelProfitOdds is not written.
                        BetsData.Rows(i)("LevelProfitStake") = "0"
                        BetsData.Rows(i)("LevelProfitBetType") = "L"
                    End If

                    'show alt level profit
                    If My.Settings.altLevelProfitOffsetOpposing = True Then
                        odds = getRealOdds(BetsData.Rows(i)("Back Odds 1").ToString)
                    Else
                        odds = getRealOdds(BetsData.Rows(i)("Lay Odds 1").ToString)
                    End If
                    If odds <> 0 Then
                        ' For the alternative lay, the opposing setting uses the back price and
                        ' raises it by a positive tick offset. Otherwise the lay price is lowered
                        ' by a positive offset, and a negative offset reverses each direction.
                        If My.Settings.altLevelProfitOffsetOpposing = True Then
                            If My.Settings.altLevelProfitTickOffset >= 0 Then
                                odds = addTicks(odds, My.Settings.altLevelProfitTickOffset, False)
                            Else
                                odds = minusTicks(odds, Math.Abs(My.Settings.altLevelProfitTickOffset), False)
                            End If
                        Else
                            If My.Settings.altLevelProfitTickOffset >= 0 Then
                                odds = minusTicks(odds, My.Settings.altLevelProfitTickOffset, False)
                            Else
                                odds = addTicks(odds, Math.Abs(My.Settings.altLevelProfitTickOffset), False)
                            End If
                        End If

                        ' Same formulas as the primary lay; only the odds differ.
                        If minLiab <> 0 Then
                            stake = RoundDown((liab + Math.Abs(minLiab)) / odds, 2)
                        Else
                            stake = RoundDown((liab - maxLiab) / odds, 2)
                        End If
                        BetsData.Rows(i)("AltLevelProfitStake") = stake
                        BetsData.Rows(i)("AltLevelProfitOdds") = odds.ToString
                        BetsData.Rows(i)("AltLevelProfitBetType") = "L"
                    Else
                        BetsData.Rows(i)("AltLevelProfitStake") = "0"
                        BetsData.Rows(i)("AltLevelProfitBetType") = "L"
                    End If

                Else

                    ' maxLiab still at the sentinel means no baseline position exists, so a zero
                    ' back stake is written.
                    If maxLiab <> 10000000 Then
                        prevailingPrice = getRealOdds(BetsData.Rows(i)("Back Odds 1").ToString)
                        If prevailingPrice <> 0 Then
                            p = Math.Abs(liab)
                            If liab <> maxLiab Then
                                ' p is the size of this row's position. Backing (p + maxLiab) /
                                ' price lets the winnings lift the row to where the others land
                                ' after losing the stake. For example, liab -50, maxLiab 40 and
                                ' back odds 5 give 90 / 5 = 18, so the row ends at -50 + 72 = 22
                                ' and the others at 40 - 18 = 22. Back stakes are rounded up.
                                stake = RoundUp((p + maxLiab) / prevailingPrice, 2)
                            Else
                                ' When this row itself holds maxLiab, the baseline comes from
                                ' getNextLowest with the sorted liabArray instead.
                                stake = RoundUp((p + getNextLowest(maxLiab, liabArray)) / prevailingPrice, 2)
                            End If
                            'set the value to min stake limit for 1000 odds
                            If prevailingPrice = 1000 And stake < Module1.sessMinStake Then
                                ' At price 1000, a stake below sessMinStake is suggested as 0.
                                stake = 0
                            End If
                            BetsData.Rows(i)("LevelProfitStake") = stake
                            BetsData.Rows(i)("LevelProfitOdds") = prevailingPrice.ToString
                            BetsData.Rows(i)("LevelProfitBetType") = "B"
                        Else
                            BetsData.Rows(i)("LevelProfitStake") = "0"
                            BetsData.Rows(i)("LevelProfitBetType") = "B"
                        End If
                    Else
                        BetsData.Rows(i)("LevelProfitStake") = "0"
                        BetsData.Rows(i)("LevelProfitBetType") = "B"
                    End If

                    If maxLiab <> 10000000 Then
                        ' For the alternative back, the opposing setting lowers the lay price by a
                        ' positive offset, and otherwise the back price is raised. Unlike the
                        ' primary back, this always uses p + maxLiab and has no getNextLowest
                        ' case.
                        If My.Settings.altLevelProfitOffsetOpposing = True Then
                            prevailingPrice = getRealOdds(BetsData.Rows(i)("Lay Odds 1").ToString)

                            If prevailingPrice <> 0 Then
                                If My.Settings.altLevelProfitTickOffset >= 0 Then
                                    prevailingPrice = minusTicks(prevailingPrice, My.Settings.altLevelProfitTickOffset, False)
                                Else
                                    prevailingPrice = addTicks(prevailingPrice, Math.Abs(My.Settings.altLevelProfitTickOffset), False)
                                End If
                                p = Math.Abs(liab)
                                stake = RoundUp((p + maxLiab) / prevailingPrice, 2)

                                'set the value to min stake limit for 1000 odds
                                If prevailingPrice = 1000 And stake < Module1.sessMinStake Then
                                    stake = 0
                                End If
                                BetsData.Rows(i)("AltLevelProfitStake") = stake
                                BetsData.Rows(i)("AltLevelProfitOdds") = prevailingPrice.ToString
                                BetsData.Rows(i)("AltLevelProfitBetType") = "B"
                            Else
                                BetsData.Rows(i)("AltLevelProfitStake") = "0"
                                BetsData.Rows(i)("AltLevelProfitBetType") = "B"
                            End If
                        Else
                            prevailingPrice = getRealOdds(BetsData.Rows(i)("Back Odds 1").ToString)
                            If prevailingPrice <> 0 Then
                                If My.Settings.altLevelProfitTickOffset >= 0 Then
                                    prevailingPrice = addTicks(prevailingPrice, My.Settings.altLevelProfitTickOffset, False)
                                Else
                                    prevailingPrice = minusTicks(prevailingPrice, Math.Abs(My.Settings.altLevelProfitTickOffset), False)
                                End If
                                p = Math.Abs(liab)
                                stake = RoundUp((p + maxLiab) / prevailingPrice, 2)

                                'set the value to min stake limit for 1000 odds
                                If prevailingPrice = 1000 And stake < Module1.sessMinStake Then
                                    stake = 0
                                End If

                                BetsData.Rows(i)("AltLevelProfitStake") = stake
                                BetsData.Rows(i)("AltLevelProfitOdds") = prevailingPrice.ToString
                                BetsData.Rows(i)("AltLevelProfitBetType") = "B"
                            Else
                                BetsData.Rows(i)("AltLevelProfitStake") = "0"
                                BetsData.Rows(i)("AltLevelProfitBetType") = "B"
                            End If
                        End If
                    Else
                        BetsData.Rows(i)("AltLevelProfitStake") = "0"
                        BetsData.Rows(i)("AltLevelProfitBetType") = "B"
                    End If
                End If



                'IMPORTANT CODE BELOW
                'attempts to offset more to lower liabilities on the same winning side which can both be covered by each others gains
                If liab < posLiab And liab >= 0 And posLiab > 0 And maxGainCount = BetsData.Rows.Count - 1 Then
                    ' This override applies when every other row shares the top position posLiab
                    ' and this row lies between 0 and it. It backs the gap: liabilities 100, 100
                    ' and 40 at back odds 3 give (100 - 40) / 3 = 20, so this row ends at 40 + 40
                    ' = 80 and the others at 100 - 20 = 80.
                    prevailingPrice = getRealOdds(BetsData.Rows(i)("Back Odds 1").ToString)
                    If prevailingPrice <> 0 Then
                        stake = RoundUp((posLiab - liab) / prevailingPrice, 2)
                        'set the value to min stake limit for 1000 odds
                        If prevailingPrice = 1000 And stake < Module1.sessMinStake Then
                            stake = 0
                        End If
                        BetsData.Rows(i)("LevelProfitStake") = stake
                        BetsData.Rows(i)("LevelProfitOdds") = prevailingPrice.ToString
                        BetsData.Rows(i)("LevelProfitBetType") = "B"
                    Else
                        BetsData.Rows(i)("LevelProfitStake") = "0"
                        BetsData.Rows(i)("LevelProfitBetType") = "B"
                    End If

                    ' The alternative price is shifted in the same directions as the alternative
                    ' back above.
                    If My.Settings.altLevelProfitOffsetOpposing = True Then
                        prevailingPrice = getRealOdds(BetsData.Rows(i)("Lay Odds 1").ToString)
                    Else
                        prevailingPrice = getRealOdds(BetsData.Rows(i)("Back Odds 1").ToString)
                    End If

                    If prevailingPrice <> 0 Then
                        If My.Settings.altLevelProfitOffsetOpposing = True Then
                            If My.Settings.altLevelProfitTickOffset >= 0 Then
                                prevailingPrice = minusTicks(prevailingPrice, My.Settings.altLevelProfitTickOffset, False)
                            Else
                                prevailingPrice = addTicks(prevailingPrice, Math.Abs(My.Settings.altLevelProfitTickOffset), False)
                            End If
                        Else
                            If My.Settings.altLevelProfitTickOffset >= 0 Then
                                prevailingPrice = addTicks(prevailingPrice, My.Settings.altLevelProfitTickOffset, False)
                            Else
                                prevailingPrice = minusTicks(prevailingPrice, Math.Abs(My.Settings.altLevelProfitTickOffset), False)
                            End If
                        End If
                        stake = RoundUp((posLiab - liab) / prevailingPrice, 2)

                        'set the value to min stake limit for 1000 odds
                        If prevailingPrice = 1000 And stake < Module1.sessMinStake Then
                            stake = 0
                        End If

                        BetsData.Rows(i)("AltLevelProfitStake") = stake
                        BetsData.Rows(i)("AltLevelProfitOdds") = prevailingPrice.ToString
                        BetsData.Rows(i)("AltLevelProfitBetType") = "B"
                    Else
                        BetsData.Rows(i)("AltLevelProfitStake") = "0"
                        BetsData.Rows(i)("AltLevelProfitBetType") = "B"
                    End If
                End If

                If liab = posLiab And liab > 0 And posLiab <> maxLiab And maxLosingCount = BetsData.Rows.Count - 1 Then
                    ' This override applies when this row alone holds posLiab and every other row
                    ' shares maxLiab. Laying (posLiab - maxLiab) / price brings it down to them;
                    ' liabilities 100, 40 and 40 at lay odds 4 give 15, and every outcome ends at
                    ' 55.
                    prevailingPrice = getRealOdds(BetsData.Rows(i)("Lay Odds 1").ToString)

                    If prevailingPrice <> 0 Then
                        stake = RoundDown((posLiab - maxLiab) / prevailingPrice, 2)
                        BetsData.Rows(i)("LevelProfitStake") = stake
                        BetsData.Rows(i)("LevelProfitOdds") = prevailingPrice.ToString
                        BetsData.Rows(i)("LevelProfitBetType") = "L"
                    Else
                        BetsData.Rows(i)("LevelProfitStake") = "0"
                        BetsData.Rows(i)("LevelProfitBetType") = "L"
                    End If

                    'show alt level profit
                    If My.Settings.altLevelProfitOffsetOpposing = True Then
                        ' The alternative lay odds are shifted in the same directions as the
                        ' alternative lay in the main branch.
                        prevailingPrice = getRealOdds(BetsData.Rows(i)("Back Odds 1").ToString)
                    Else
                        prevailingPrice = getRealOdds(BetsData.Rows(i)("Lay Odds 1").ToString)
                    End If
                    If prevailingPrice <> 0 Then
                        If My.Settings.altLevelProfitOffsetOpposing = True Then
                            If My.Settings.altLevelProfitTickOffset >= 0 Then
                                prevailingPrice = addTicks(prevailingPrice, My.Settings.altLevelProfitTickOffset, False)
                            Else
                                prevailingPrice = minusTicks(prevailingPrice, Math.Abs(My.Settings.altLevelProfitTickOffset), False)
                            End If
                        Else
                            If My.Settings.altLevelProfitTickOffset >= 0 Then
                                prevailingPrice = minusTicks(prevailingPrice, My.Settings.altLevelProfitTickOffset, False)
                            Else
                                prevailingPrice = addTicks(prevailingPrice, Math.Abs(My.Settings.altLevelProfitTickOffset), False)
                            End If
                        End If

                        stake = RoundDown((posLiab - maxLiab) / prevailingPrice, 2)
                        BetsData.Rows(i)("AltLevelProfitStake") = stake
                        BetsData.Rows(i)("AltLevelProfitOdds") = prevailingPrice.ToString
                        BetsData.Rows(i)("AltLevelProfitBetType") = "L"
                    Else
                        BetsData.Rows(i)("AltLevelProfitStake") = "0"
                        BetsData.Rows(i)("AltLevelProfitBetType") = "L"
                    End If
                End If
            Next


            'display the future level profit position if the stake value of the top level profit suggestion is greater than zero
            If prevRow >= 0 And prevRow < BetsData.Rows.Count Then
                ' Runs only when prevRow is within the row range. A suggestion counts when either
                ' stake is 0.01 or more, and the projection receives the row's primary type, stake
                ' and odds plus the alternative odds and stake.
                If getVal(BetsData.Rows(prevRow)("LevelProfitStake").ToString) >= 0.01D Or getVal(BetsData.Rows(prevRow)("AltLevelProfitStake").ToString) >= 0.01 Then
                    showFuturePosition(New Integer() {prevRow}, New String() {BetsData.Rows(prevRow)("LevelProfitBetType").ToString}, New Decimal() {getVal(BetsData.Rows(prevRow)("LevelProfitStake").ToString)}, New Decimal() {getVal(BetsData.Rows(prevRow)("LevelProfitOdds").ToString)}, New Decimal() {getVal(BetsData.Rows(prevRow)("AltLevelProfitOdds").ToString)}, New Decimal() {getVal(BetsData.Rows(prevRow)("AltLevelProfitStake").ToString)}, False)
                Else
                    ' With no usable suggestion, the projected columns are blanked on every row,
                    ' not just prevRow.
                    For i = 0 To BetsData.Rows.Count - 1
                        BetsData.Rows(i)("FutureLevelProfit") = ""
                        BetsData.Rows(i)("AltFutureLevelProfit") = ""
                    Next
                End If
            End If


        Catch ex As Exception
            ' Exceptions are logged and swallowed. Rows written before the failure keep their new
            ' values, while later rows keep their previous ones.
            logDiagnostic(Me, "calcGreenUp:" & ex.ToString, Nothing)
        End Try
    End Sub
#End Region

End Class
