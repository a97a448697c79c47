' Fills and refreshes the market block of an Excel worksheet through Object-typed ranges and cell
' arrays. setOddsCells fills a caller-supplied array with each selection's name, three back and
' three lay price/amount pairs and three further market figures. removeSurplusRows and
' blankSupplementaryColumns act only when updateAfterMarketChanged is set, locating their ranges
' from a row and column passed in or from the anchor tb.excelCell. The two per-row routines update
' the bet reference, matched-average and P&L cells of a trigger array. Range writes go through
' setCells, and any non-empty message it returns is raised as an exception, while setOddsCells
' catches every exception and retries after a short sleep.
Imports System.Threading.Thread
Imports System.Runtime.InteropServices
Partial Public Class Excel

    ''' <summary>
    ''' Runner count that sets how many rows blankSupplementaryColumns reads back and rewrites.
    ''' </summary>
    Private numberRunners As Integer
    ''' <summary>
    ''' Gate for both removeSurplusRows and blankSupplementaryColumns; when False neither method
    ''' touches the sheet.
    ''' </summary>
    Private updateAfterMarketChanged As Boolean
    ''' <summary>
    ''' Items expose selectionName; its Count also sets the row offset of the area below the
    ''' selections in removeSurplusRows.
    ''' </summary>
    Private pricesData As ArrayList
    ''' <summary>
    ''' Bets keyed by reference text; updateAverageOddsMatched looks up the reference with "N"
    ''' removed and "U" appended.
    ''' </summary>
    Private betsData As Hashtable
    ' Writes odds, money available for odds, bet refs and total matched to Excel sheet
    Private Sub setOddsCells(wCells As Object)
        Dim rCount As Integer
        Dim col As Integer
        ' Each pass writes every row from the start, so a pass cut short by an exception is redone
        ' in full rather than resumed.
        Do
            Dim retry As Boolean = False
            Try
                ' The variable named col is really the target row: data row rCount goes to row
                ' rCount + 4, so the first selection lands in row 4 of wCells.
                For rCount = 0 To tb.BetsData.Rows.Count - 1
                    col = rCount + 4
                    If Not tb.showRaceCardNrsInExcel Then
                        wCells(col, 0) = "'" & tb.BetsData.Rows(rCount)("Selection") 'add apostrophe to ensure excel doesn't convert a horse name to a number or a date
                    Else
                        ' An empty race card number falls back to the bare name, written without
                        ' the apostrophe prefix.
                        If tb.BetsData.Rows(rCount)("raceCardNo").ToString = "" Then
                            wCells(col, 0) = tb.BetsData.Rows(rCount)("Selection")
                        Else
                            wCells(col, 0) = tb.BetsData.Rows(rCount)("raceCardNo").ToString + ". " & tb.BetsData.Rows(rCount)("Selection")
                        End If
                    End If

                    ' Columns 1 to 12 hold six price/amount pairs ordered Back 3, Back 2, Back 1,
                    ' Lay 1, Lay 2, Lay 3, so the best back and best lay prices sit side by side
                    ' in columns 5 to 8.
                    wCells(col, 1) = tb.getOdds(tb.BetsData.Rows(rCount)("Back Odds 3").ToString)
                    wCells(col, 2) = tb.getMoneyAvailable(tb.BetsData.Rows(rCount)("Back Odds 3").ToString)
                    ' A price with no money available is shown as 0, so an empty ladder level
                    ' never shows a stale price. The same rule is applied to each of the six pairs
                    ' below.
                    If wCells(col, 2) = 0 Then wCells(col, 1) = 0

                    wCells(col, 3) = tb.getOdds(tb.BetsData.Rows(rCount)("Back Odds 2").ToString)
                    wCells(col, 4) = tb.getMoneyAvailable(tb.BetsData.Rows(rCount)("Back Odds 2").ToString)
                    If wCells(col, 4) = 0 Then wCells(col, 3) = 0

                    wCells(col, 5) = tb.getOdds(tb.BetsData.Rows(rCount)("Back Odds 1").ToString)
                    wCells(col, 6) = tb.getMoneyAvailable(tb.BetsData.Rows(rCount)("Back Odds 1").ToString)
                    If wCells(col, 6) = 0 Then wCells(col, 5) = 0

                    wCells(col, 7) = tb.getOdds(tb.BetsData.Rows(rCount)("Lay Odds 1").ToString)
                    wCells(col, 8) = tb.getMoneyAvailable(tb.BetsData.Rows(rCount)("Lay Odds 1").ToString)
                    If wCells(col, 8) = 0 Then wCells(col, 7) = 0

                    wCells(col, 9) = tb.getOdds(tb.BetsData.Rows(rCount)("Lay Odds 2").ToString)
                    wCells(col, 10) = tb.getMoneyAvailable(tb.BetsData.Rows(rCount)("Lay Odds 2").ToString)
                    If wCells(col, 10) = 0 Then wCells(col, 9) = 0

                    wCells(col, 11) = tb.getOdds(tb.BetsData.Rows(rCount)("Lay Odds 3").ToString)
                    wCells(col, 12) = tb.getMoneyAvailable(tb.BetsData.Rows(rCount)("Lay Odds 3").ToString)
                    If wCells(col, 12) = 0 Then wCells(col, 11) = 0

                    ' Columns 13 to 15 are passed through getVal rather than the odds helpers.
                    wCells(col, 13) = getVal(tb.BetsData.Rows(rCount)("reductionFactor").ToString)
                    wCells(col, 14) = getVal(tb.BetsData.Rows(rCount)("lastMatched").ToString)
                    wCells(col, 15) = getVal(tb.BetsData.Rows(rCount)("totalMatched").ToString)
                Next
            Catch ex As Exception 'excel is too busy to accept value so wait a bit
                ' Waits 10 ms and then repeats the whole pass. The loop exits only after a pass
                ' finishes with no exception.
                Sleep(10)
                retry = True
            End Try
            If Not retry Then Exit Do
        Loop
    End Sub
    ' Clear cells after last selection in the event that the last selection is moved up within the p&l data e.g. selection is suspended
    Private Sub removeSurplusRows(ByRef xlRange1 As Object, ByRef triggColCount As Integer, ByRef row2 As Integer, ByRef col As Integer, ByRef retryErrorMsg As String)
        ' All work is skipped unless the market changed. The row and column arguments give the
        ' block's anchor, and xlRange1 must already point at the cell below the last selection.
        If updateAfterMarketChanged Then
            Dim checkRowCount As Integer
            Dim cellContent As Object = getCellValue(xlRange1, 1, 1, "Reading cell below last selection")
            Dim values(,) As Object
            ' If the first cell below the last selection is empty, there is nothing left over to
            ' clear.
            If Str1(cellContent) = "" Then Exit Sub
            checkRowCount = 1
            ' Counts down from row 1 until the first empty cell. For example, three filled cells
            ' end the loop with checkRowCount = 4, so the cleared area is four rows deep and
            ' includes the first blank one.
            Do Until Str1(getCellValue(xlRange1, checkRowCount, 1, "")) = ""
                checkRowCount += 1
            Loop
            ' A freshly dimensioned array holds Nothing in every element, so writing it blanks the
            ' range.
            ReDim values(checkRowCount, 15)
            ' The first sixteen columns of the leftover rows (col to col + 15) are cleared, which
            ' matches the width of the odds block written by setOddsCells.
            xlRange1 = getXLRange(rowColToExcelRef(row2 + pricesData.Count + 4, col), rowColToExcelRef(row2 + pricesData.Count + 4 + (checkRowCount - 1), col + 15), "Getting cell range below last selection", Nothing) 'starts two rows below odds content 
            retryErrorMsg = setCells(xlRange1, values, "Writing blank cells below last selection")
            ' An empty string from setCells means success; any other text stops the method with an
            ' exception carrying that message.
            If retryErrorMsg <> "" Then Throw New Exception(retryErrorMsg)
            ' tb.clearTriggers selects which setting applies: the auto-select setting when it is
            ' True, the manual-select setting when it is False.
            If (tb.clearTriggers And tb.autoSelectClearsTriggers) Or (Not tb.clearTriggers And tb.manualSelectClearsTriggers) Then
                ReDim values(checkRowCount, triggColCount - 2)
                ' Clearing triggers blanks col + 19 through col + 16 + triggColCount, which is
                ' triggColCount - 2 columns.
                xlRange1 = getXLRange(rowColToExcelRef(row2 + pricesData.Count + 4, col + 19), rowColToExcelRef(row2 + pricesData.Count + 4 + (checkRowCount - 1), col + 16 + triggColCount), "Getting trigger range", Nothing)
                retryErrorMsg = setCells(xlRange1, values, "Clearing bet refs")
                If retryErrorMsg <> "" Then Throw New Exception(retryErrorMsg)
            Else
                ReDim values(checkRowCount, triggColCount - 6)
                ' Otherwise clearing starts at col + 23, which leaves the four columns col + 19 to
                ' col + 22 untouched. The span is triggColCount - 6 columns.
                xlRange1 = getXLRange(rowColToExcelRef(row2 + pricesData.Count + 4, col + 23), rowColToExcelRef(row2 + pricesData.Count + 4 + (checkRowCount - 1), col + 16 + triggColCount), "Getting trigger range", Nothing)
                retryErrorMsg = setCells(xlRange1, values, "Clearing bet refs")
                If retryErrorMsg <> "" Then Throw New Exception(retryErrorMsg)
            End If
        End If
    End Sub
    ' Blank supplementary columns to then fill with values as appropriate. Add ref, bet time, matched odds, matched stake to equivalent column on Excel sheet.
    Private Sub blankSupplementaryColumns(ByRef xlRange3 As Object, wCells As Object, ByRef triggColCount As Integer, ByRef retryErrorMsg As String)
        Dim rCount As Integer
        Dim row As Integer
        Dim col As Integer
        Dim id As Integer
        If updateAfterMarketChanged Then
            ' Converts the anchor reference into row and column numbers through its ByRef
            ' arguments. The trigger block starts four rows down and 19 columns across from the
            ' anchor.
            excelRefToRowCol(tb.excelCell, row, col)
            Dim values(numberRunners - 1, 4 + (triggColCount - 7)) As Object
            xlRange3 = getXLRange(rowColToExcelRef(row + 4, col + 19), rowColToExcelRef(row + 4 + (numberRunners - 1), col + 16 + triggColCount), "Getting trigger range", Nothing) 'starts two rows below odds content - price, price, bet ref, bet time, matched odds, matched stake, P&L, reason why bet won't be placed
            ' The array dimensioned above is replaced by what getCells reads. Columns 1 to 4 of
            ' that array are never changed below, so ref, bet time, matched odds and matched stake
            ' go back to the sheet as they were read.
            values = getCells(xlRange3, retryErrorMsg, "Reading ref, bet time, matched odds, matched stake and P&L columns") 'reads content of the above cells before  they are cleared
            If retryErrorMsg <> "" Then Throw New Exception(retryErrorMsg)
            Dim idx As Integer
            ' Elements are addressed from index 1, so runner rCount is row rCount + 1. Column 5
            ' holds the P&L, and each optional column follows in turn.
            For rCount = 0 To numberRunners - 1 'clear the ref, date, matched, pandL, reason cells
                ' idx is increased before each write, so the first enabled option lands in column
                ' 6. For example, with only SP and Form enabled, SP goes to column 6 and Form to
                ' column 7.
                idx = 5
                ' The order of these checks fixes the column each option occupies, so adding or
                ' moving one option shifts every later one. Each enabled column is blanked with a
                ' single space.
                If tb.includeSPInExcel Then
                    idx += 1
                    values(rCount + 1, idx) = " "
                End If
                If tb.includeRaceCardNrInExcel Then
                    idx += 1
                    values(rCount + 1, idx) = " "
                End If
                If tb.includeFormInExcel Then
                    idx += 1
                    values(rCount + 1, idx) = " "
                End If
                If tb.includeDaysSinceLastRunInExcel Then
                    idx += 1
                    values(rCount + 1, idx) = " "
                End If
                If tb.includeJockeyInExcel Then
                    idx += 1
                    values(rCount + 1, idx) = " "
                End If
                If tb.includeTrainerInExcel Then
                    idx += 1
                    values(rCount + 1, idx) = " "
                End If
                If tb.includeOwnerInExcel Then
                    idx += 1
                    values(rCount + 1, idx) = " "
                End If
                If tb.includeAgeWeightInExcel Then
                    idx += 1
                    values(rCount + 1, idx) = " "
                End If
                If tb.includeBredInExcel Then
                    idx += 1
                    values(rCount + 1, idx) = " "
                End If
                If tb.includeDamInExcel Then
                    idx += 1
                    values(rCount + 1, idx) = " "
                End If
                If tb.includeSireInExcel Then
                    idx += 1
                    values(rCount + 1, idx) = " "
                End If
                If tb.includeDamSireInExcel Then
                    idx += 1
                    values(rCount + 1, idx) = " "
                End If
                If tb.includeColourSexInExcel Then
                    idx += 1
                    values(rCount + 1, idx) = " "
                End If
                If tb.includeOfficialRatingInExcel Then
                    idx += 1
                    values(rCount + 1, idx) = " "
                End If
                If tb.includeForecastPriceInExcel Then
                    idx += 1
                    values(rCount + 1, idx) = " "
                End If
                If tb.includeJockeyClaimInExcel Then
                    idx += 1
                    values(rCount + 1, idx) = " "
                End If
                If tb.includeWearingInExcel Then
                    idx += 1
                    values(rCount + 1, idx) = " "
                End If
                If tb.includeStallDrawInExcel Then
                    idx += 1
                    values(rCount + 1, idx) = " "
                End If
                If tb.includeOffsetMatchedFlagInExcel Then
                    idx += 1
                    values(rCount + 1, idx) = " "
                End If
                If tb.includeOffsetBetRefsInExcel Then
                    idx += 1
                    values(rCount + 1, idx) = " "
                End If
                If tb.includeAvgLastMatchedPriceInExcel Then
                    idx += 1
                    values(rCount + 1, idx) = " "
                End If
                If tb.includeDogMFInExcel Then
                    idx += 1
                    values(rCount + 1, idx) = " "
                End If
                If tb.includeSelecIdInExcel Then
                    idx += 1
                    values(rCount + 1, idx) = " "
                End If
                If tb.includeSilksURLInExcel Then
                    idx += 1
                    values(rCount + 1, idx) = " "
                End If
                If tb.includeSilksDescInExcel Then
                    idx += 1
                    values(rCount + 1, idx) = " "
                End If
                If tb.includeLevelProfitInExcel Then
                    idx += 1
                    values(rCount + 1, idx) = " "
                End If
                ' Tennis scores take six consecutive columns.
                If tb.includeTennisScoresInExcel Then
                    idx += 1
                    values(rCount + 1, idx) = " "
                    idx += 1
                    values(rCount + 1, idx) = " "
                    idx += 1
                    values(rCount + 1, idx) = " "
                    idx += 1
                    values(rCount + 1, idx) = " "
                    idx += 1
                    values(rCount + 1, idx) = " "
                    idx += 1
                    values(rCount + 1, idx) = " "
                End If
                If tb.includeRaceStatusInExcel Then
                    idx += 1
                    values(rCount + 1, idx) = " "
                End If
                If tb.includeResultInExcel Then
                    idx += 1
                    values(rCount + 1, idx) = " "
                End If
                If tb.includeGoingInExcel Then
                    idx += 1
                    values(rCount + 1, idx) = " "
                End If
                ' The tracking-data sub-columns are only counted when tracking data is enabled,
                ' each one chosen by its label in the tpdExcelColumns setting.
                If tb.includeTPDInExcel Then
                    If My.Settings.tpdExcelColumns.Contains("Total distance (m)") Then
                        idx += 1
                        values(rCount + 1, idx) = " "
                    End If
                    If My.Settings.tpdExcelColumns.Contains("Distance to go (m)") Then
                        idx += 1
                        values(rCount + 1, idx) = " "
                    End If
                    If My.Settings.tpdExcelColumns.Contains("Running time (s)") Then
                        idx += 1
                        values(rCount + 1, idx) = " "
                    End If
                    If My.Settings.tpdExcelColumns.Contains("Leader distance (m)") Then
                        idx += 1
                        values(rCount + 1, idx) = " "
                    End If
                    If My.Settings.tpdExcelColumns.Contains("Metres back from leader") Then
                        idx += 1
                        values(rCount + 1, idx) = " "
                    End If
                    If My.Settings.tpdExcelColumns.Contains("Running order") Then
                        idx += 1
                        values(rCount + 1, idx) = " "
                    End If
                    If My.Settings.tpdExcelColumns.Contains("Speed") Then
                        idx += 1
                        values(rCount + 1, idx) = " "
                    End If
                    If My.Settings.tpdExcelColumns.Contains("Speed (course par)") Then
                        idx += 1
                        values(rCount + 1, idx) = " "
                    End If
                    If My.Settings.tpdExcelColumns.Contains("Smoothed velocity") Then
                        idx += 1
                        values(rCount + 1, idx) = " "
                    End If
                    If My.Settings.tpdExcelColumns.Contains("Speed of leader runner") Then
                        idx += 1
                        values(rCount + 1, idx) = " "
                    End If
                    If My.Settings.tpdExcelColumns.Contains("Speed of fastest runner") Then
                        idx += 1
                        values(rCount + 1, idx) = " "
                    End If
                    If My.Settings.tpdExcelColumns.Contains("Speed of slowest runner") Then
                        idx += 1
                        values(rCount + 1, idx) = " "
                    End If
                    If My.Settings.tpdExcelColumns.Contains("Stride frequency") Then
                        idx += 1
                        values(rCount + 1, idx) = " "
                    End If
                    If My.Settings.tpdExcelColumns.Contains("Stride frequency (course par)") Then
                        idx += 1
                        values(rCount + 1, idx) = " "
                    End If
                    If My.Settings.tpdExcelColumns.Contains("Progress") Then
                        idx += 1
                        values(rCount + 1, idx) = " "
                    End If
                    If My.Settings.tpdExcelColumns.Contains("Lng/Lat") Then
                        idx += 1
                        values(rCount + 1, idx) = " "
                    End If
                    If My.Settings.tpdExcelColumns.Contains("Lng/Lat (predicted in 1 second)") Then
                        idx += 1
                        values(rCount + 1, idx) = " "
                    End If
                    If My.Settings.tpdExcelColumns.Contains("Timestamp") Then
                        idx += 1
                        values(rCount + 1, idx) = " "
                    End If
                    If My.Settings.tpdExcelColumns.Contains("Timestamp ms") Then
                        idx += 1
                        values(rCount + 1, idx) = " "
                    End If
                    If My.Settings.tpdExcelColumns.Contains("Speed ranking") Then
                        idx += 1
                        values(rCount + 1, idx) = " "
                    End If
                    If My.Settings.tpdExcelColumns.Contains("Velocity fluctuation") Then
                        idx += 1
                        values(rCount + 1, idx) = " "
                    End If
                    If My.Settings.tpdExcelColumns.Contains("Velocity error") Then
                        idx += 1
                        values(rCount + 1, idx) = " "
                    End If
                    If My.Settings.tpdExcelColumns.Contains("Cadence error") Then
                        idx += 1
                        values(rCount + 1, idx) = " "
                    End If
                End If

                ' id = -1 means no price entry matched this row's name.
                id = -1
                For n As Integer = 0 To pricesData.Count - 1
                    ' Mid drops the first character of the name cell, which is the apostrophe
                    ' setOddsCells adds when race card numbers are not shown. When they are shown,
                    ' the name is the whole cell or the text after the "N. " prefix. If several
                    ' entries match, the last one wins. No match leaves id at -1, which writes 0 for P&L.
                    If tb.showRaceCardNrsInExcel Then
                        Dim cellText As String = Str1(wCells(rCount + 4, 0))
                        If pricesData(n).selectionName = cellText Or (InStr(cellText, ". ") <> 0 AndAlso pricesData(n).selectionName = Mid(cellText, InStr(cellText, ". ") + 2)) Then id = n
                    Else
                        If pricesData(n).selectionName = Mid(wCells(rCount + 4, 0), 2) Then id = n
                    End If
                Next
                ' For a single-winner market excelWinPandL picks the format, and for any other
                ' market excelPlacePandL does. When the flag is set, the cell gets the text
                ' "profit;liability"; otherwise it gets the profit alone.
                If tb.numberOfWinners = 1 Then
                    If Not tb.excelWinPandL Then
                        If id <> -1 Then
                            values(rCount + 1, 5) = tb.gridProfit(id)
                        Else
                            values(rCount + 1, 5) = 0
                        End If
                    Else
                        If id <> -1 Then
                            values(rCount + 1, 5) = tb.gridProfit(id).ToString + ";" + tb.gridLiability(id).ToString
                        Else
                            values(rCount + 1, 5) = 0
                        End If
                    End If
                Else
                    If Not tb.excelPlacePandL Then
                        If id <> -1 Then
                            values(rCount + 1, 5) = tb.gridProfit(id)
                        Else
                            values(rCount + 1, 5) = 0
                        End If
                    Else
                        If id <> -1 Then
                            values(rCount + 1, 5) = tb.gridProfit(id).ToString + ";" + tb.gridLiability(id).ToString
                        Else
                            values(rCount + 1, 5) = 0
                        End If
                    End If
                End If
            Next

            ' The whole block, both the preserved columns and the rewritten ones, goes back in one
            ' write.
            retryErrorMsg = setCells(xlRange3, values, "Writing ref, bet time, matched odds, matched stake, P&L and additional columns (after market changed)")
            If retryErrorMsg <> "" Then Throw New Exception(retryErrorMsg)
        End If
    End Sub
    ' if a prior bet has been placed on the current market average matched odds placed for the market. if so write matched odds in 3rd column and matched stake in 4th column.
    Private Sub updateAverageOddsMatched(wCellsT1 As Object, r As Integer, ByRef ref As String)
        Dim averageOddsMatched As Decimal
        Dim moneyMatched As Decimal
        Dim UBetRef As String
        Dim uBet As MUBet

        ' Skips an empty reference, one starting with PENDING or ERROR, and every row while
        ' tb.clearTriggers is set. And does not short-circuit, so each Mid call runs even when the
        ' cell is empty.
        If Str1(wCellsT1(r + 1, 1)) <> "" And Not Mid(Str1(wCellsT1(r + 1, 1)), 1, 7) = "PENDING" And Not Mid(Str1(wCellsT1(r + 1, 1)), 1, 5) = "ERROR" And Not tb.clearTriggers Then
            Dim backLayPending As String = ""
            ' Only the text before the first "_" is kept as the reference; the rest is saved so it
            ' can be added back. Because ref is ByRef, the caller receives this reduced reference,
            ' without P but still with any N.
            ref = wCellsT1(r + 1, 1)
            If InStr(ref, "_") <> 0 Then
                backLayPending = Mid(ref, InStr(ref, "_") + 1)
                ref = Left(ref, InStr(ref, "_") - 1)
            End If
            ' Every "P" is removed, not only a trailing one.
            ref = Replace(ref, "P", "")

            ' Averages are looked up with "N" also removed, and the results go to column 3
            ' (matched odds) and column 4 (matched stake).
            Call getAverageOddsMatched(Replace(ref, "N", ""), averageOddsMatched, moneyMatched)
            wCellsT1(r + 1, 3) = averageOddsMatched
            wCellsT1(r + 1, 4) = moneyMatched
            UBetRef = Replace(ref, "N", "") + "U"
            If betsData.ContainsKey(UBetRef) Then
                uBet = betsData(UBetRef)
            Else
                uBet = Nothing
            End If

            ' The "P" marker is put back only when the "U" entry exists and some money has
            ' matched. Example: "123P_X" becomes ref "123" with suffix "X", the lookup key is
            ' "123U", and the cell is rewritten as "123P_X". If the condition fails, the cell
            ' keeps its original text.
            If Not IsNothing(uBet) And moneyMatched > 0 Then
                If backLayPending = "" Then
                    wCellsT1(r + 1, 1) = ref & "P"
                Else
                    wCellsT1(r + 1, 1) = ref & "P_" + backLayPending
                End If
            End If
        End If
    End Sub
    ' update the profit and loss cell
    Private Sub updateProfitAndLoss(wCellsT1 As Object, r As Integer, id As Integer)
        ' Same format choice as in blankSupplementaryColumns, but id must be a valid index into
        ' gridProfit and gridLiability; there is no -1 fallback to 0 here.
        If tb.numberOfWinners = 1 Then
            If Not tb.excelWinPandL Then
                wCellsT1(r + 1, 5) = tb.gridProfit(id)
            Else
                wCellsT1(r + 1, 5) = tb.gridProfit(id).ToString + ";" + tb.gridLiability(id).ToString
            End If
        Else
            If Not tb.excelPlacePandL Then
                wCellsT1(r + 1, 5) = tb.gridProfit(id)
            Else
                wCellsT1(r + 1, 5) = tb.gridProfit(id).ToString + ";" + tb.gridLiability(id).ToString
            End If
        End If
    End Sub
End Class
