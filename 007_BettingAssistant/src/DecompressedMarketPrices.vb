' Parses a compressed exchange price string into market status fields, per-runner price ladders
' and lookup tables, and can add virtual (cross-matched) prices. decompressMarketPrices is the
' entry point: it splits the header from the ':'-separated runner records, reads the status
' fields, fills nonRunnerTable, then runs crossMatching and makeRunnerTables. crossMatching must
' call extractPrices, calcVirtualBackBets, calcVirtualLayBets and createNewPrices in that order,
' because each step reads arrays the earlier ones filled and the lay step overwrites the real lay
' ladder in place. makeRunnerTables then turns runnerInfo and runnerInfoV into SelectionPrices
' objects under a lock. Other private routines parse a second price string for comparison, a
' full-depth string into marketDepths, and traded volume into RunnerInfo objects.
Imports System.Xml.XPath

Imports betfairPro
''' <summary>
''' Serializable: every field is included except rawData and rawData1, which are marked
''' NonSerialized.
''' </summary>
<Serializable()>
Public Class DecompressedMarketPrices
    ''' <summary>
    ''' Raw header field 9, in the ';' and ',' layout that extractNonRunners parses.
    ''' </summary>
    Public nonRunners As String
    Public marketId As String
    Public asianMarket As Boolean
    Public marketInPlay As Boolean
    Public marketSuspended As Boolean
    Public marketClosed As Boolean
    ''' <summary>
    ''' Runner records after the header, one per selection, each 'selection fields|back ladder|lay
    ''' ladder' with fields split by '~'; Nothing when the string has no runner part or parsing
    ''' failed.
    ''' </summary>
    Public runnerInfo() As String
    ''' <summary>
    ''' Runner records from the second price string parsed by decompressMarketPrices1, compared by
    ''' position with runnerInfoV.
    ''' </summary>
    Public runnerInfo1() As String
    ''' <summary>
    ''' Rebuilt runner records with virtual prices merged in, same layout as runnerInfo, but every
    ''' ladder block is odds~amount~flag~level.
    ''' </summary>
    Public runnerInfoV() As String
    ''' <summary>
    ''' SelectionPrices keyed by selection id and handicap joined with '_', built from runnerInfo;
    ''' runnerVTable is built the same way from runnerInfoV.
    ''' </summary>
    Public runnerTable As New Hashtable
    Public runnerVTable As New Hashtable
    ''' <summary>
    ''' Held while both runner tables are cleared and refilled.
    ''' </summary>
    Private runnerTableSync As New Object
    ''' <summary>
    ''' nonRunnerStruc entries keyed by selection id with any '_0' removed.
    ''' </summary>
    Public nonRunnerTable As New Hashtable
    Public inPlayDelay As String
    Public numberOfWinners As Integer
    ''' <summary>
    ''' True when header field 5 is 'H'; such markets skip cross matching unless the crossMatching
    ''' setting is on.
    ''' </summary>
    Private historicMarket As Boolean
    Public suspendReason As String
    Public version As Decimal
    ''' <summary>
    ''' myMarketDepth per selection id, kept across calls and refreshed by
    ''' decompressFullMarketPrices.
    ''' </summary>
    Private marketDepths As New Hashtable
    ''' <summary>
    ''' Rows are runners in runnerInfo order, columns are ladder levels 0 to 2 with 0 the best
    ''' price; extractPrices re-dimensions, and so zeroes, all these arrays on each update.
    ''' </summary>
    Private bestBack(0, 0) As Decimal
    Private backMoney(0, 0) As Decimal
    Private bestLay(0, 0) As Decimal
    Private layMoney(0, 0) As Decimal
    ''' <summary>
    ''' Per runner and level: 0 for no virtual stake, 1 when a virtual price was inserted as a new
    ''' level, 2 when virtual stake was added to an existing price.
    ''' </summary>
    Private virtualLayBet(0, 0) As Byte
    ''' <summary>
    ''' Back ladder after virtual back offers are merged; it starts as a copy of bestBack.
    ''' </summary>
    Private bestBackV(0, 0) As Decimal
    Private backMoneyV(0, 0) As Decimal
    Private virtualBackBet(0, 0) As Byte
    ''' <summary>
    ''' Unsnapped virtual back odds and its stake per runner, taken from the first pass of
    ''' calcVirtualBackBets.
    ''' </summary>
    Private bToLOdds(0) As Decimal
    Private bToLStake(0) As Decimal
    ''' <summary>
    ''' Maps 'selectionId_handicap' to 'odds_stake' built from bToLOdds and bToLStake;
    ''' createNewPrices refills it.
    ''' </summary>
    Public backToLayOdds As New Hashtable
    ''' <summary>
    ''' Last main price string, written out in the mismatch dump of compareCrossMatchingPrices.
    ''' </summary>
    <NonSerialized>
    Private rawData As String
    ''' <summary>
    ''' Last second price string; compared with prevWebPrices to detect an unchanged string.
    ''' </summary>
    <NonSerialized>
    Private rawData1 As String
    ''' <summary>
    ''' Counts repeated comparisons with differences for the same second string; the dump is written
    ''' when it reaches 2.
    ''' </summary>
    Private diffCount As Integer
    Private prevWebPrices As String
    ''' <summary>
    ''' RunnerInfo objects keyed by selection id text and kept across calls, so a ladder level
    ''' missing from a later update keeps its earlier value.
    ''' </summary>
    Private runners As New Hashtable
    ''' <summary>
    ''' Entry point for one update. It reads the header fields, refills the non-runner table, builds
    ''' virtual ladders where they apply and rebuilds the runner tables; tb_ is not read here.
    ''' </summary>
    Public Sub decompressMarketPrices(ByVal prices As String, ByVal tb_ As betfairTabPage, ByVal asianMarket_ As Boolean)
        Try

            Dim i, j As Integer
            asianMarket = asianMarket_
            rawData = prices
            i = 1
            ' Moves i just past the fifth '~'; the next step lands after the sixth, so the ':'
            ' search skips any ':' inside the first six header fields. When no '~' is left, InStr
            ' returns 0, so i falls back to 1 and the search starts again from the beginning.
            For j = 1 To 5
                i = InStr(i, prices, "~") + 1
            Next j
            i = InStr(i, prices, "~") + 1
            i = InStr(i, prices, ":")
            ' No runner part: only the id and, when present, a CLOSED status are read; every other
            ' field keeps its value from the previous update.
            If i = 0 Then
                runnerInfo = Nothing
                Dim tmp() As String = Split(prices, "~")
                marketId = tmp(0)
                ' A string without '~' splits into one element, so the Length check guards the
                ' status read.
                If tmp.Length >= 3 AndAlso tmp(2) = "CLOSED" Then
                    marketClosed = True
                End If
                Exit Sub
            Else
                marketClosed = False
            End If
            ' Everything after the found ':' becomes the runner list and everything before it the
            ' header, e.g. 'id~x~ACTIVE~0~1~N~~1.5~~:r1:r2' gives a ten-field header and runners
            ' r1 and r2.
            Dim tmp1 As String = Mid(prices, i + 1, Len(prices) - i)
            Dim tmp2 As String = Mid(prices, 1, i - 1)
            runnerInfo = Split(tmp1, ":")
            Dim tmp3() As String = Split(tmp2, "~")

            marketId = tmp3(0)
            ' Any status other than ACTIVE counts as suspended, so a CLOSED market is both
            ' suspended and closed.
            marketSuspended = (tmp3(2) <> "ACTIVE")
            marketClosed = (tmp3(2) = "CLOSED")
            inPlayDelay = tmp3(3)
            ' A delay above 0, or the value -1, marks the market in play; -1 is then stored as
            ' '0'. Example: '-1' gives marketInPlay True and inPlayDelay '0', while '0' gives
            ' False.
            marketInPlay = (Val(inPlayDelay) > 0 Or Val(inPlayDelay) = -1)
            If Val(inPlayDelay) = -1 Then
                inPlayDelay = "0"
            End If
            ' Val yields 0 for a non-numeric field; with 0 winners no virtual price is made,
            ' because winners minus the implied-probability sum is never positive for positive
            ' odds.
            numberOfWinners = Val(tmp3(4))
            historicMarket = (tmp3(5) = "H")
            suspendReason = tmp3(6)
            version = getVal(tmp3(7))
            nonRunners = tmp3(9)
            Call extractNonRunners(nonRunners)
            ' Cross matching fills runnerInfoV. It always runs for live markets and for historic
            ' ones only with the setting, which matches the endIndex rule in makeRunnerTables, so
            ' runnerInfoV is read only after it was built.
            If Not historicMarket Then
                Call crossMatching()
            Else
                If My.Settings.crossMatching Then
                    Call crossMatching()
                End If
            End If

            makeRunnerTables()

        Catch ex As Exception
            ' On any parse error the runner records are dropped and the non-runner text cleared;
            ' fields set before the error keep their new values.
            runnerInfo = Nothing
            nonRunners = ""
        End Try


    End Sub

    ''' <summary>
    ''' Parses entries 'selectionId,withdrawalTime,reductionFactor' separated by ';' into
    ''' nonRunnerTable. An empty argument returns before the Clear and leaves the previous entries;
    ''' empty entries are skipped, a duplicate id keeps its first entry, and a malformed entry ends
    ''' parsing through the empty Catch, keeping earlier entries. Example: '123_0,t1,25;' stores key
    ''' '123' with reduction factor 25.
    ''' </summary>
    Private Sub extractNonRunners(ByVal t As String)
        Try
            If t = "" Then Exit Sub
            Dim t_array() As String
            Dim t_s1() As String
            Dim t_s As String
            Dim nrs As nonRunnerStruc
            nonRunnerTable.Clear()
            t_array = Split(t, ";")
            For Each t_s In t_array
                If t_s = "" Then Continue For
                t_s1 = Split(t_s, ",")
                ' Removes '_0' from the id, so '123_0' and '123' share one key.
                t_s1(0) = Replace(t_s1(0), "_0", "")
                If Not nonRunnerTable.ContainsKey(t_s1(0)) Then
                    nrs = New nonRunnerStruc
                    nrs.selecId = t_s1(0)
                    nrs.reductionFactor = getVal(t_s1(2))
                    nrs.withdrawalTime = t_s1(1)
                    nonRunnerTable.Add(t_s1(0), nrs)
                End If
            Next
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Rebuilds runnerTable from runnerInfo and, when cross matching applies, runnerVTable from
    ''' runnerInfoV, turning each runner into a SelectionPrices with three back and three lay
    ''' entries. A missing level is added as odds 0 and amount 0, so positions in the lists always
    ''' match ladder levels. The lock covers the clear and the refill together. An error is logged
    ''' and leaves the tables partly filled.
    ''' </summary>
    Private Sub makeRunnerTables()
        Try
            SyncLock runnerTableSync


                Dim r() As String
                Dim sp() As String
                Dim bl() As String
                Dim t_sp1 As New SelectionPrices
                Dim indexId As String
                Dim odds, amount As Decimal
                Dim a As Byte
                Dim ri() As String
                Dim endIndex As Integer

                runnerTable.Clear()
                runnerVTable.Clear()

                ' endIndex 2 processes both record sets; 1 processes only the real ones, for
                ' historic markets without the setting, where runnerInfoV was not rebuilt.
                endIndex = 2
                If historicMarket And Not My.Settings.crossMatching Then
                    endIndex = 1
                End If

                For a = 1 To endIndex
                    If a = 1 Then
                        ri = runnerInfo
                    Else
                        ri = runnerInfoV
                    End If
                    For Each r1 In ri
                        r = r1.Split("|")
                        sp = r(0).Split("~")
                        ' Joins selection id and numeric handicap with '_', so one selection with
                        ' several handicap lines gets separate entries.
                        indexId = sp(0) & "_" & getVal(sp(4))
                        t_sp1 = New SelectionPrices
                        t_sp1.marketId = marketId
                        t_sp1.selectionId = sp(0)
                        t_sp1.totalMatched = getVal(sp(2))
                        t_sp1.lastPriceMatched = getVal(sp(3))
                        t_sp1.handicap = getVal(sp(4))
                        t_sp1.reductionFactor = getVal(sp(5))
                        t_sp1.sortPriority = getVal(sp(6))
                        t_sp1.projectedSP = getVal(sp(8))
                        t_sp1.actualSP = getVal(sp(9))

                        'extract best back, mid-back, worst-back prices and amounts
                        bl = r(1).Split("~")
                        ' Each ladder block spans four fields, so levels start at indices 0, 4 and
                        ' 8; in runnerInfoV the third field is the flag text such as 'L1'.
                        odds = 0
                        amount = 0
                        If bl.Length >= 2 Then
                            odds = getVal(bl(0))
                            amount = getVal(bl(1))
                            ' For virtual records virtualBet collects six two-character codes,
                            ' three back then three lay; a missing level adds 'L0' or 'B0' so
                            ' positions stay fixed, e.g. 'L1L0L0B2B0B0'.
                            If a = 2 Then
                                t_sp1.virtualBet = bl(2)
                            End If
                        Else
                            If a = 2 Then
                                t_sp1.virtualBet = "L0"
                            End If
                        End If
                        t_sp1.backOdds.Add(odds)
                        t_sp1.backAmounts.Add(amount)
                        odds = 0
                        amount = 0
                        If bl.Length >= 6 Then
                            odds = getVal(bl(4))
                            amount = getVal(bl(5))
                            If a = 2 Then
                                t_sp1.virtualBet = t_sp1.virtualBet & bl(6)
                            End If
                        Else
                            If a = 2 Then
                                t_sp1.virtualBet = t_sp1.virtualBet & "L0"
                            End If
                        End If
                        t_sp1.backOdds.Add(odds)
                        t_sp1.backAmounts.Add(amount)
                        odds = 0
                        amount = 0
                        If bl.Length >= 10 Then
                            odds = getVal(bl(8))
                            amount = getVal(bl(9))
                            If a = 2 Then
                                t_sp1.virtualBet = t_sp1.virtualBet & bl(10)
                            End If
                        Else
                            If a = 2 Then
                                t_sp1.virtualBet = t_sp1.virtualBet & "L0"
                            End If
                        End If
                        t_sp1.backOdds.Add(odds)
                        t_sp1.backAmounts.Add(amount)

                        'extract best lay, mid-lay, worst-lay prices and amounts
                        bl = r(2).Split("~")
                        odds = 0
                        amount = 0
                        If bl.Length >= 2 Then
                            odds = getVal(bl(0))
                            amount = getVal(bl(1))
                            If a = 2 Then
                                t_sp1.virtualBet = t_sp1.virtualBet & bl(2)
                            End If
                        Else
                            If a = 2 Then
                                t_sp1.virtualBet = t_sp1.virtualBet & "B0"
                            End If
                        End If
                        t_sp1.layOdds.Add(odds)
                        t_sp1.layAmounts.Add(amount)
                        odds = 0
                        amount = 0
                        If bl.Length >= 6 Then
                            odds = getVal(bl(4))
                            amount = getVal(bl(5))
                            If a = 2 Then
                                t_sp1.virtualBet = t_sp1.virtualBet & bl(6)
                            End If
                        Else
                            If a = 2 Then
                                t_sp1.virtualBet = t_sp1.virtualBet & "B0"
                            End If
                        End If
                        t_sp1.layOdds.Add(odds)
                        t_sp1.layAmounts.Add(amount)
                        odds = 0
                        amount = 0
                        If bl.Length >= 11 Then
                            odds = getVal(bl(8))
                            amount = getVal(bl(9))
                            If a = 2 Then
                                t_sp1.virtualBet = t_sp1.virtualBet & bl(10)
                            End If
                        Else
                            If a = 2 Then
                                t_sp1.virtualBet = t_sp1.virtualBet & "B0"
                            End If
                        End If
                        t_sp1.layOdds.Add(odds)
                        t_sp1.layAmounts.Add(amount)

                        ' Add throws on a duplicate key; the Catch logs it, and the remaining
                        ' runners are left out of the table.
                        If a = 1 Then
                            runnerTable.Add(indexId, t_sp1)
                        Else
                            runnerVTable.Add(indexId, t_sp1)
                        End If
                    Next

                Next a
            End SyncLock
        Catch ex As Exception
            logDiagnostic(Nothing, ex.ToString, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' For each runner, finds or creates its RunnerInfo in runners, copies the ladder levels that
    ''' are present plus last price and total matched, then calls RunnerInfo.analyseTradedVolume.
    ''' Levels missing from this update are not cleared, so they keep earlier values. For the first
    ''' runner in runnerInfo only, a back or lay volume of 1000 or more is written to the diagnostic
    ''' log. There is no Try block, so a Nothing runnerInfo or a short record throws to the caller.
    ''' </summary>
    Private Sub analyseTradedVolume()
        Dim j As Integer
        Dim tradedVol, lastPrice As Decimal
        Dim selId As Integer
        Dim prices() As String
        Dim pricest() As String
        For j = 0 To runnerInfo.Length - 1
            Dim info() As String = runnerInfo(j).Split("|")
            Dim sp() As String = info(0).Split("~")
            ' The id goes through Val to an Integer and back to text as the key, so '0123' and
            ' '123' share one entry.
            selId = Val(sp(0))
            tradedVol = getVal(sp(2))
            lastPrice = getVal(sp(3))
            prices = info(1).Split("~")
            pricest = info(2).Split("~")
            Dim ri As RunnerInfo
            If Not runners.ContainsKey(selId.ToString) Then
                ri = New RunnerInfo
                runners.Add(selId.ToString, ri)
            Else
                ri = CType(runners(selId.ToString), RunnerInfo)
            End If
            If prices.Length >= 2 Then
                ri.bestBackPrices(0) = getVal(prices(0))
                ri.backAmounts(0) = getVal(prices(1))
            End If
            If prices.Length >= 6 Then
                ri.bestBackPrices(1) = getVal(prices(4))
                ri.backAmounts(1) = getVal(prices(5))
            End If
            If prices.Length >= 10 Then
                ri.bestBackPrices(2) = getVal(prices(8))
                ri.backAmounts(2) = getVal(prices(9))
            End If
            If pricest.Length >= 2 Then
                ri.bestLayPrices(0) = getVal(pricest(0))
                ri.layAmounts(0) = getVal(pricest(1))
            End If
            If pricest.Length >= 6 Then
                ri.bestLayPrices(1) = getVal(pricest(4))
                ri.layAmounts(1) = getVal(pricest(5))
            End If
            If pricest.Length >= 10 Then
                ri.bestLayPrices(2) = getVal(pricest(8))
                ri.layAmounts(2) = getVal(pricest(9))
            End If

            ri.lastPriceMatched = lastPrice
            ri.totalMatched = tradedVol
            ri.analyseTradedVolume()

            If j = 0 Then
                If ri.backVolume >= 1000 Then
                    logDiagnostic(Nothing, "Back!", Nothing)
                End If
                If ri.layVolume >= 1000 Then
                    logDiagnostic(Nothing, "Lay!", Nothing)
                End If
            End If

        Next
    End Sub

    ''' <summary>
    ''' Applies the same header rule as decompressMarketPrices to a second price string but keeps
    ''' only its runner records in runnerInfo1 and the whole string in rawData1; no status field is
    ''' read. Without a ':' after the sixth '~', runnerInfo1 becomes Nothing.
    ''' </summary>
    Private Sub decompressMarketPrices1(ByVal prices As String)

        Try
            Dim i, j As Integer
            rawData1 = prices
            i = 1
            For j = 1 To 5
                i = InStr(i, prices, "~") + 1
            Next j
            i = InStr(i, prices, "~") + 1

            i = InStr(i, prices, ":")
            If i = 0 Then
                runnerInfo1 = Nothing
                Exit Sub
            End If

            Dim tmp As String
            tmp = Mid(prices, i + 1, Len(prices) - i)
            runnerInfo1 = Split(tmp, ":")

        Catch ex As Exception
            runnerInfo1 = Nothing
            nonRunners = ""
        End Try


    End Sub

    ''' <summary>
    ''' Copies ladder levels from runnerInfo into the n-by-3 arrays used by the virtual bet
    ''' calculations, n being the runner count. ReDim clears every array, so absent levels read as 0
    ''' and the virtual flags start at 0 on each update. bestBackV and backMoneyV start as copies of
    ''' the real back ladder, so a runner without a virtual back offer keeps its real one. Example:
    ''' back part '3.5~20~x~y~3.4~15~x~y' fills levels 0 and 1 and leaves level 2 at 0.
    ''' </summary>
    Private Sub extractPrices()
        Try
            ReDim bestBack(runnerInfo.Length - 1, 2)
            ReDim bestLay(runnerInfo.Length - 1, 2)
            ReDim backMoney(runnerInfo.Length - 1, 2)
            ReDim layMoney(runnerInfo.Length - 1, 2)
            ReDim bestBackV(runnerInfo.Length - 1, 2)
            ReDim backMoneyV(runnerInfo.Length - 1, 2)
            ReDim virtualBackBet(runnerInfo.Length - 1, 2)
            ReDim virtualLayBet(runnerInfo.Length - 1, 2)
            ReDim bToLOdds(runnerInfo.Length - 1)
            ReDim bToLStake(runnerInfo.Length - 1)

            Dim i As Integer
            Dim pricesArray() As String
            For i = 0 To runnerInfo.Length - 1
                pricesArray = Split(runnerInfo(i), "|")
                'extract best back, mid-back, worst-back prices and amounts
                pricesArray = Split(pricesArray(1), "~")
                If pricesArray.Length >= 2 Then
                    bestBack(i, 0) = getVal(pricesArray(0))
                    backMoney(i, 0) = getVal(pricesArray(1))
                    bestBackV(i, 0) = bestBack(i, 0)
                    backMoneyV(i, 0) = backMoney(i, 0)
                End If
                If pricesArray.Length >= 6 Then
                    bestBack(i, 1) = getVal(pricesArray(4))
                    backMoney(i, 1) = getVal(pricesArray(5))
                    bestBackV(i, 1) = bestBack(i, 1)
                    backMoneyV(i, 1) = backMoney(i, 1)
                End If
                If pricesArray.Length >= 10 Then
                    bestBack(i, 2) = getVal(pricesArray(8))
                    backMoney(i, 2) = getVal(pricesArray(9))
                    bestBackV(i, 2) = bestBack(i, 2)
                    backMoneyV(i, 2) = backMoney(i, 2)
                End If
                ' Splits the record again, because pricesArray now holds the back fields.
                pricesArray = Split(runnerInfo(i), "|")
                'extract best lay, mid-lay, worst-lay prices and amounts
                pricesArray = Split(pricesArray(2), "~")
                If pricesArray.Length >= 2 Then
                    bestLay(i, 0) = getVal(pricesArray(0))
                    layMoney(i, 0) = getVal(pricesArray(1))
                End If
                If pricesArray.Length >= 6 Then
                    bestLay(i, 1) = getVal(pricesArray(4))
                    layMoney(i, 1) = getVal(pricesArray(5))
                End If
                If pricesArray.Length >= 10 Then
                    bestLay(i, 2) = getVal(pricesArray(8))
                    layMoney(i, 2) = getVal(pricesArray(9))
                End If

            Next

        Catch ex As Exception
            logDiagnostic(Nothing, ex.ToString, Nothing)
        End Try


    End Sub

    ''' <summary>
    ''' Rebuilds each runner record into runnerInfoV from its selection part and new back and lay
    ''' parts, and refills backToLayOdds. Each nonzero level is written as odds~amount~Lflag~level
    ''' on the back side or odds~amount~Bflag~level on the lay side, with level counted from 1. Back
    ''' values come from bestBackV and backMoneyV; lay values come from bestLay and layMoney, which
    ''' calcVirtualLayBets has already replaced with the merged ladder.
    ''' </summary>
    Private Sub createNewPrices()
        Dim info(), temp() As String
        ReDim runnerInfoV(runnerInfo.Length - 1)
        backToLayOdds.Clear()
        Dim i As Integer
        Dim j As Integer
        Dim sId, handicap As String

        For i = 0 To runnerInfo.Length - 1
            info = Split(runnerInfo(i), "|")
            temp = Split(info(0), "~")
            sId = temp(0)
            handicap = Val(temp(4)).ToString
            ' Add throws if two runners share selection id and handicap; there is no Catch here,
            ' so the exception reaches decompressMarketPrices.
            backToLayOdds.Add(sId & "_" & handicap, bToLOdds(i).ToString & "_" & bToLStake(i).ToString)
            For j = 0 To 2
                ' Levels with zero odds are left out of the rebuilt part.
                If bestBackV(i, j) <> 0 Then
                    If j = 0 Then
                        info(1) = bestBackV(i, j) & "~" & backMoneyV(i, j) & "~L" & virtualBackBet(i, j).ToString & "~" & (j + 1).ToString
                    Else
                        info(1) = info(1) & "~" & bestBackV(i, j) & "~" & backMoneyV(i, j) & "~L" & virtualBackBet(i, j).ToString & "~" & (j + 1).ToString
                    End If
                End If
                If bestLay(i, j) <> 0 Then
                    If j = 0 Then
                        info(2) = bestLay(i, j) & "~" & layMoney(i, j) & "~B" & virtualLayBet(i, j).ToString & "~" & (j + 1).ToString
                    Else
                        info(2) = info(2) & "~" & bestLay(i, j) & "~" & layMoney(i, j) & "~B" & virtualLayBet(i, j).ToString & "~" & (j + 1).ToString
                    End If
                End If

            Next

            runnerInfoV(i) = info(0) & "|" & info(1) & "|" & info(2)

        Next
    End Sub


    ''' <summary>
    ''' Runs the four steps in a fixed order: extractPrices fills the arrays, calcVirtualBackBets
    ''' reads the real lay ladder, calcVirtualLayBets then overwrites bestLay and layMoney with its
    ''' merged result, and createNewPrices formats both sides. Swapping the two calculation steps
    ''' would feed virtual lay prices into the back calculation.
    ''' </summary>
    Private Sub crossMatching()
        extractPrices()
        calcVirtualBackBets()
        calcVirtualLayBets()
        createNewPrices()
    End Sub

    ''' <summary>
    ''' Compares the rebuilt ladders in runnerInfoV with the second string's records in runnerInfo1,
    ''' by position, over three back and three lay levels. A level differs when the odds differ at
    ''' all or the amounts differ by more than 10, e.g. 25 against 36 differs but 25 against 35 does
    ''' not. Any error, such as runnerInfo1 being shorter than runnerInfo, is swallowed by the empty
    ''' Catch.
    ''' </summary>
    Private Sub compareCrossMatchingPrices()
        Try
            Dim temp1() As String
            Dim temp() As String
            Dim infot() As String
            Dim different As Boolean = False

            For i As Integer = 0 To runnerInfo.Length - 1

                temp1 = Split(runnerInfoV(i), "|")
                temp = Split(runnerInfo1(i), "|")
                infot = Split(runnerInfo(i), "|")
                For j As Integer = 1 To 2

                    Dim price() As String = Split(temp1(j), "~")
                    Dim sp() As String = Split(temp(j), "~")

                    Dim spOdds, spAmount, priceOdds, priceAmount As Decimal
                    ' A missing level counts as odds 0 and amount 0 on that side.
                    If sp.Length >= 2 Then
                        spOdds = getVal(sp(0))
                        spAmount = getVal(sp(1))
                    Else
                        spOdds = 0
                        spAmount = 0
                    End If
                    If price.Length >= 2 Then
                        priceOdds = getVal(price(0))
                        priceAmount = getVal(price(1))
                    Else
                        priceOdds = 0
                        priceAmount = 0
                    End If
                    If priceOdds <> spOdds Then
                        different = True
                    End If
                    If Math.Abs(priceAmount - spAmount) > 10 Then
                        different = True
                    End If

                    If sp.Length >= 6 Then
                        spOdds = getVal(sp(4))
                        spAmount = getVal(sp(5))
                    Else
                        spOdds = 0
                        spAmount = 0
                    End If
                    If price.Length >= 6 Then
                        priceOdds = getVal(price(4))
                        priceAmount = getVal(price(5))
                    Else
                        priceOdds = 0
                        priceAmount = 0
                    End If
                    If priceOdds <> spOdds Then
                        different = True
                    End If
                    If Math.Abs(priceAmount - spAmount) > 10 Then
                        different = True
                    End If

                    If sp.Length >= 10 Then
                        spOdds = getVal(sp(8))
                        spAmount = getVal(sp(9))
                    Else
                        spOdds = 0
                        spAmount = 0
                    End If
                    If price.Length >= 10 Then
                        priceOdds = getVal(price(8))
                        priceAmount = getVal(price(9))
                    Else
                        priceOdds = 0
                        priceAmount = 0
                    End If
                    If priceOdds <> spOdds Then
                        different = True
                    End If
                    If Math.Abs(priceAmount - spAmount) > 10 Then
                        different = True
                    End If
                Next
            Next

            ' The first sighting of a differing second string resets diffCount to 0, and repeats
            ' raise it to 1 and then 2; the dump is written only at 2, so it appears once, on the
            ' third straight differing comparison of an unchanged string. A comparison without
            ' differences leaves diffCount and prevWebPrices as they were.
            If different Then
                If rawData1 = prevWebPrices Then
                    diffCount += 1
                    If diffCount = 2 Then
                        logDiagnostic(Nothing, "Virtual bets calculated differently for " & marketId, Nothing)
                        logDiagnostic(Nothing, "***********************************************************", Nothing)

                        logDiagnostic(Nothing, rawData, Nothing)
                        logDiagnostic(Nothing, rawData1, Nothing)

                        logDiagnostic(Nothing, "My odds", Nothing)
                        For i As Integer = 0 To runnerInfo.Length - 1
                            temp1 = Split(runnerInfoV(i), "|")
                            ' Pads the split to three elements, so the log line works even when
                            ' the record has no '|' parts.
                            ReDim Preserve temp1(2)
                            logDiagnostic(Nothing, temp1(1) & "|" & temp1(2), Nothing)
                        Next
                        logDiagnostic(Nothing, "Website odds", Nothing)
                        For i As Integer = 0 To runnerInfo.Length - 1
                            temp = Split(runnerInfo1(i), "|")
                            ReDim Preserve temp(2)
                            logDiagnostic(Nothing, temp(1) & "|" & temp(2), Nothing)
                        Next
                        logDiagnostic(Nothing, "***********************************************************", Nothing)

                    End If
                Else
                    diffCount = 0
                End If
                prevWebPrices = rawData1
            End If
        Catch
        End Try

    End Sub

    ''' <summary>
    ''' For each runner i, derives virtual back offers from the lay ladders of all other runners and
    ''' merges them into a copy of i's back ladder, writing the result to bestBackV and backMoneyV.
    ''' a and b are working copies of lay odds and amounts, c and d of back odds and amounts; they
    ''' are refreshed from the real arrays for every runner, so one runner's consumption never
    ''' affects the next. Each pass prices one offer from the current best lay levels, inserts or
    ''' merges it, consumes the matching lay stakes, and repeats until a pass adds nothing.
    ''' </summary>
    Private Sub calcVirtualBackBets()
        Try
            Dim i, i1 As Integer
            Dim equivaSp1, virtualBackOdds As Decimal
            Dim j As Byte
            Dim sum As Decimal
            Dim cur_backStake As Decimal
            Dim t As Boolean
            Dim mostNegative As Decimal
            Dim a(runnerInfo.Length - 1, 2) As Decimal
            Dim b(runnerInfo.Length - 1, 2) As Decimal
            Dim c(runnerInfo.Length - 1, 2) As Decimal
            Dim d(runnerInfo.Length - 1, 2) As Decimal

            For i = 0 To runnerInfo.Length - 1

                For i1 = 0 To runnerInfo.Length - 1
                    For j = 0 To 2
                        a(i1, j) = bestLay(i1, j)
                        b(i1, j) = layMoney(i1, j)
                        c(i1, j) = bestBack(i1, j)
                        d(i1, j) = backMoney(i1, j)
                    Next
                Next
                Dim iterations As Byte = 0
                Dim marketToLayNotCovered As Decimal = 0
                Dim backOddsAvailCovered As Decimal = 0
                Do
                    ' Sums implied probabilities 1/odds over the other runners' best lay prices
                    ' and finds the smallest nonzero payout, odds × amount, among them;
                    ' mostNegative stays -1 when there is none. Example: others lay 2.0 for 30 and
                    ' 4.0 for 10, so the sum is 0.75 and the payouts are 60 and 40, giving 40.
                    sum = 0
                    mostNegative = -1
                    For i1 = 0 To runnerInfo.Length - 1
                        If i1 <> i Then
                            If a(i1, 0) <> 0 Then
                                sum = sum + (1 / a(i1, 0))
                            End If
                            Dim backProfit As Decimal = a(i1, 0) * b(i1, 0)
                            If ((backProfit < mostNegative) Or (mostNegative = -1)) And (backProfit <> 0) Then
                                mostNegative = backProfit
                            End If
                        End If
                    Next
                    ' The equivalent odds are 1/(winners − sum); with one winner and a sum of 0.75
                    ' this gives 4.0. A sum at or above the number of winners gives 0, and the
                    ' pass then adds nothing, which ends the loop.
                    If (numberOfWinners - sum) > 0 Then
                        equivaSp1 = 1 / (numberOfWinners - sum)
                    Else
                        equivaSp1 = 0
                    End If
                    t = False
                    ' Offers below 1.01 are ignored and values above 1000 are capped;
                    ' virtualBackOdds keeps the unsnapped value while getNearestOdds snaps
                    ' equivaSp1 to a price.
                    If equivaSp1 >= 1.01D Then

                        If equivaSp1 > 1000 Then equivaSp1 = 1000

                        virtualBackOdds = equivaSp1
                        equivaSp1 = getNearestOdds(Math.Round(equivaSp1, 5), 1, asianMarket, False, False, 1.5D, 999.5D, 1D)

                        ' The stake is the smallest payout divided by the offer odds, e.g. 40 /
                        ' 4.0 = 10, the amount the thinnest opposing lay level can cover;
                        ' cur_backStake1 uses the unsnapped odds for bToLStake.
                        cur_backStake = Math.Round(mostNegative / equivaSp1, 2)
                        Dim cur_backStake1 As Decimal = Math.Round(mostNegative / virtualBackOdds, 2)

                        ' Stakes below sessMinStake are carried in marketToLayNotCovered and added
                        ' back while the snapped odds stay the same; a new price drops the carry.
                        If equivaSp1 = backOddsAvailCovered Then
                            cur_backStake = cur_backStake + marketToLayNotCovered
                        Else
                            marketToLayNotCovered = 0
                        End If
                        backOddsAvailCovered = equivaSp1

                        ' Only the first pass, priced from the real best lay levels, is stored in
                        ' bToLOdds and bToLStake.
                        If iterations = 0 Then
                            bToLOdds(i) = Math.Round(virtualBackOdds, 3)
                            bToLStake(i) = cur_backStake1
                        End If

                        For j = 0 To 2
                            ' Picks the first level the offer beats, meaning a higher price than
                            ' that back level or an empty level, and only while the offer stays
                            ' below the runner's own best lay or there is no lay, so the virtual
                            ' back never crosses the real lay. Example: back ladder 3.8, 3.6, 3.4
                            ' with an offer at 4.0 inserts at level 0, shifts the others down and
                            ' drops 3.4.
                            If ((equivaSp1 > c(i, j)) Or (c(i, j) = 0)) And ((equivaSp1 < a(i, 0)) Or (a(i, 0) = 0)) Then

                                'if the available back stake is at least the min stake then insert it as a new bloc of back prices
                                'else carry it over to the next pass at the same odds
                                If cur_backStake >= sessMinStake Then
                                    ' Inserting at level j moves deeper odds and amounts down one
                                    ' level and drops the old level 2.
                                    Select Case j
                                        Case 0
                                            c(i, 2) = c(i, 1)
                                            c(i, 1) = c(i, 0)
                                            c(i, 0) = equivaSp1
                                            virtualBackBet(i, 0) = 1
                                            d(i, 2) = d(i, 1)
                                            d(i, 1) = d(i, 0)
                                            d(i, 0) = cur_backStake
                                        Case 1
                                            c(i, 2) = c(i, 1)
                                            c(i, 1) = equivaSp1
                                            virtualBackBet(i, 1) = 1
                                            d(i, 2) = d(i, 1)
                                            d(i, 1) = cur_backStake
                                        Case 2
                                            c(i, 2) = equivaSp1
                                            virtualBackBet(i, 2) = 1
                                            d(i, 2) = cur_backStake
                                    End Select

                                    marketToLayNotCovered = 0
                                Else  'cur_backStake < sessMinStake
                                    marketToLayNotCovered = marketToLayNotCovered + cur_backStake

                                End If
                                t = True
                                Exit For
                            ElseIf (equivaSp1 = c(i, j)) And (cur_backStake <> 0) Then
                                'if equivaSp1 = c(i, j) then add back stake to matching bloc of prices
                                d(i, j) = d(i, j) + cur_backStake
                                ' Flag 2 marks virtual stake added to a real price; a level
                                ' already flagged 1 keeps 1.
                                If virtualBackBet(i, j) = 0 Then
                                    virtualBackBet(i, j) = 2
                                End If
                                marketToLayNotCovered = 0
                                t = True
                                Exit For
                            End If
                        Next
                        'if a virtual bet was added then consume the matching lay stakes on the other selections and repeat the loop
                        If t Then
                            ' Each other runner gives up the lay stake that backs the offer,
                            ' smallest payout / its lay odds. With payout 40, the 2.0 level needs
                            ' 20 of its 30 and keeps 10, while the 4.0 level needs all 10, so it
                            ' is removed and the next level moves up, giving the next pass a new
                            ' price.
                            For i1 = 0 To runnerInfo.Length - 1
                                If i1 <> i Then
                                    If a(i1, 0) <> 0 Then
                                        cur_backStake = Math.Round(mostNegative / a(i1, 0), 2)
                                    Else
                                        cur_backStake = 0
                                    End If
                                    If cur_backStake >= b(i1, 0) Then
                                        a(i1, 0) = a(i1, 1)
                                        a(i1, 1) = a(i1, 2)
                                        a(i1, 2) = 0
                                        b(i1, 0) = b(i1, 1)
                                        b(i1, 1) = b(i1, 2)
                                        b(i1, 2) = 0
                                    Else
                                        b(i1, 0) = b(i1, 0) - cur_backStake
                                    End If

                                End If
                            Next

                        End If


                    End If
                    iterations = iterations + 1
                    ' After 250 passes on one runner, every further pass writes a diagnostic
                    ' entry.
                    If iterations > 250 Then
                        logDiagnostic(Nothing, "test", Nothing)
                    End If

                Loop Until t = False
                ' Only runner i's back row is taken from the working copy; other rows of c and d
                ' are discarded.
                For j = 0 To 2
                    bestBackV(i, j) = c(i, j)
                    backMoneyV(i, j) = d(i, j)
                Next

            Next
        Catch ex As Exception
            logDiagnostic(Nothing, ex.ToString, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Mirrors calcVirtualBackBets: for each runner i, derives virtual lay offers from the other
    ''' runners' back ladders, merges them into a copy of i's lay ladder and writes the result
    ''' straight into bestLay and layMoney. Working copies are refreshed per runner. Row i of the
    ''' real lay arrays is read before it is replaced, and other runners' rows of a are never used,
    ''' so the in-place write leaves later runners unaffected.
    ''' </summary>
    Private Sub calcVirtualLayBets()
        Try
            Dim i, i1 As Integer
            Dim equivaSp1 As Decimal
            Dim j As Byte
            Dim sum As Decimal
            Dim cur_layStake As Decimal
            Dim t As Boolean
            Dim mostNegative As Decimal

            Dim a(runnerInfo.Length - 1, 2) As Decimal
            Dim b(runnerInfo.Length - 1, 2) As Decimal
            Dim c(runnerInfo.Length - 1, 2) As Decimal
            Dim d(runnerInfo.Length - 1, 2) As Decimal

            For i = 0 To runnerInfo.Length - 1

                For i1 = 0 To runnerInfo.Length - 1
                    For j = 0 To 2
                        a(i1, j) = bestLay(i1, j)
                        b(i1, j) = layMoney(i1, j)
                        c(i1, j) = bestBack(i1, j)
                        d(i1, j) = backMoney(i1, j)
                    Next
                Next

                Dim iterations As Byte = 0
                Dim marketToBackNotCovered As Decimal = 0
                Dim previousSp As Decimal = 0

                Do
                    sum = 0
                    mostNegative = -1
                    ' Sums 1/back odds over the other runners and takes the smallest nonzero back
                    ' odds × amount. If any other runner has no back price, sum and mostNegative
                    ' become 0, which gives equivaSp1 = 1/winners; that is not above 1 for one or
                    ' more winners, so no virtual lay is made.
                    For i1 = 0 To runnerInfo.Length - 1
                        If i1 <> i Then
                            If c(i1, 0) <> 0 Then
                                sum = sum + (1 / c(i1, 0))
                            End If
                            Dim layProfit As Decimal = c(i1, 0) * d(i1, 0)
                            If c(i1, 0) = 0 Then
                                'if equivalent sp is 0 then no point looking at other lay bets since this is likely to be a no-bet market and equivalent sp is meaningless
                                sum = 0
                                mostNegative = 0
                                Exit For
                            End If
                            If ((layProfit < mostNegative) Or (mostNegative = -1)) And (layProfit <> 0) Then
                                mostNegative = layProfit
                            End If
                        End If
                    Next

                    If (numberOfWinners - sum) > 0 Then
                        equivaSp1 = 1 / (numberOfWinners - sum)
                    Else
                        equivaSp1 = 0
                    End If

                    t = False
                    ' Offers are made only above 1; the price is capped at 1000 before snapping
                    ' and raised to at least 1.01 afterwards.
                    If equivaSp1 > 1 Then

                        If equivaSp1 > 1000 Then equivaSp1 = 1000
                        equivaSp1 = getNearestOdds(Math.Round(equivaSp1, 5), 2, asianMarket, False, False, 1.5D, 999.5D, 1D)
                        If equivaSp1 < 1.01D Then equivaSp1 = 1.01D
                        ' Example: others back at 2.0 for 30 and 4.0 for 10, giving a sum of 0.75,
                        ' equivalent odds of 4.0, a smallest product of 40 and a lay stake of 40 /
                        ' 4.0 = 10.
                        cur_layStake = Math.Round(mostNegative / equivaSp1, 2)

                        ' Stakes below the minimum build up in marketToBackNotCovered while the
                        ' snapped price repeats, as in the back calculation.
                        If equivaSp1 = previousSp Then
                            cur_layStake = cur_layStake + marketToBackNotCovered
                        Else
                            marketToBackNotCovered = 0
                        End If
                        previousSp = equivaSp1

                        For j = 0 To 2
                            ' Inserts at the first level where the offer is lower than that lay
                            ' price or the level is empty, and only while it stays above the
                            ' runner's own best back, so it never crosses the back side.
                            If ((equivaSp1 < a(i, j)) Or (a(i, j) = 0)) And ((equivaSp1 > c(i, 0))) Then

                                If cur_layStake >= sessMinStake Then
                                    Select Case j
                                        Case 0
                                            a(i, 2) = a(i, 1)
                                            a(i, 1) = a(i, 0)
                                            a(i, 0) = equivaSp1
                                            virtualLayBet(i, 0) = 1
                                            b(i, 2) = b(i, 1)
                                            b(i, 1) = b(i, 0)
                                            b(i, 0) = cur_layStake
                                        Case 1
                                            a(i, 2) = a(i, 1)
                                            a(i, 1) = equivaSp1
                                            virtualLayBet(i, 1) = 1
                                            b(i, 2) = b(i, 1)
                                            b(i, 1) = cur_layStake
                                        Case 2
                                            a(i, 2) = equivaSp1
                                            virtualLayBet(i, 2) = 1
                                            b(i, 2) = cur_layStake
                                    End Select

                                    marketToBackNotCovered = 0
                                Else
                                    marketToBackNotCovered = marketToBackNotCovered + cur_layStake
                                End If
                                t = True
                                Exit For
                            ElseIf (equivaSp1 = a(i, j)) And (cur_layStake <> 0) Then
                                'if equivaSp1 = a(i, j) then add lay stake to matching bloc of prices
                                b(i, j) = b(i, j) + cur_layStake
                                If virtualLayBet(i, j) = 0 Then
                                    virtualLayBet(i, j) = 2
                                End If
                                t = True
                                marketToBackNotCovered = 0
                                Exit For
                            End If
                        Next
                        'if a virtual bet was added then consume the matching back stakes on the other selections and repeat the loop
                        If t Then
                            ' Takes smallest product / back odds from each other runner's best
                            ' back amount, removing the level once it is used up, so the next pass
                            ' is priced from the next back level.
                            For i1 = 0 To runnerInfo.Length - 1
                                If i1 <> i Then
                                    If c(i1, 0) <> 0 Then
                                        cur_layStake = Math.Round(mostNegative / c(i1, 0), 2)
                                    Else
                                        cur_layStake = 0
                                    End If
                                    If cur_layStake >= d(i1, 0) Then
                                        c(i1, 0) = c(i1, 1)
                                        c(i1, 1) = c(i1, 2)
                                        c(i1, 2) = 0
                                        d(i1, 0) = d(i1, 1)
                                        d(i1, 1) = d(i1, 2)
                                        d(i1, 2) = 0
                                    Else
                                        d(i1, 0) = d(i1, 0) - cur_layStake
                                    End If

                                End If
                            Next

                        End If
                    End If

                    iterations = iterations + 1
                Loop Until t = False
                ' Writes runner i's merged lay ladder over the real one; createNewPrices reads it
                ' from here.
                For j = 0 To 2
                    bestLay(i, j) = a(i, j)
                    layMoney(i, j) = b(i, j)
                Next

            Next
        Catch ex As Exception
            logDiagnostic(Nothing, ex.ToString, Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' Parses a full-depth price string into marketDepths. For each runner record, the selection id
    ''' comes from the first part and the second part is read in groups of five fields: odds, back
    ''' amount, lay amount and the two BSP amounts. Errors are logged with a prefix and leave the
    ''' entries parsed so far in place.
    ''' </summary>
    Private Sub decompressFullMarketPrices(ByVal prices As String)

        Try
            Dim i As Integer
            ' Escaped separators such as '\:' become '^' before splitting, so they are not treated
            ' as separators.
            If InStr(prices, "\") <> 0 Then
                prices = Replace(prices, "\:", "^")
                prices = Replace(prices, "\,", "^")
                prices = Replace(prices, "\;", "^")
                prices = Replace(prices, "\~", "^")
                prices = Replace(prices, "\|", "^")
            End If
            ' A string without '~' is ignored. Runner records start after the first ':' in the
            ' whole string, so this relies on the header holding no unescaped ':'.
            Dim j As Integer = InStr(prices, "~")
            If j <> 0 Then
                Dim str As String = Mid(prices, 1, j - 1)

                j = InStr(prices, ":")

                Dim runners() As String = Split(Mid(prices, j + 1, Len(prices) - j), ":")

                For j = 0 To runners.Length - 1

                    Dim details() As String = runners(j).Split("|")
                    Dim selDetails() As String = details(0).Split("~")
                    Dim mD As myMarketDepth
                    ' Reuses the existing myMarketDepth for a selection id, so an object from an
                    ' earlier call is updated in place.
                    If Not marketDepths.Contains(selDetails(0)) Then
                        mD = New myMarketDepth
                        marketDepths.Add(selDetails(0), mD)
                    Else
                        mD = CType(marketDepths.Item(selDetails(0)), myMarketDepth)
                    End If
                    Dim mdi As Integer = -1
                    Dim depthInfo() As String = details(1).Split("~")
                    mD.selecId = selDetails(0)
                    ' mdi restarts at -1, so the first ReDim Preserve cuts marketDepth to one
                    ' element and the array ends up with exactly this update's groups. Example: 12
                    ' depth fields give groups at 0, 5 and 10, so three entries, the last holding
                    ' only odds and a back amount.
                    For i = 0 To depthInfo.Length - 1 Step 5
                        mdi = mdi + 1
                        ReDim Preserve mD.marketDepth(mdi)
                        mD.marketDepth(mdi) = New AvailabilityInfo
                        ' These bounds checks let a short last group leave its remaining amounts
                        ' at their defaults.
                        If i <= depthInfo.Length - 1 Then
                            mD.marketDepth(mdi).odds = CType(getVal(depthInfo(i)), Double) 'give back odds in their original format in the market structure and myAPI
                        End If
                        If i + 1 <= depthInfo.Length - 1 Then
                            mD.marketDepth(mdi).totalAvailableBackAmount = CType(getVal(depthInfo(i + 1)), Double)
                        End If
                        If i + 2 <= depthInfo.Length - 1 Then
                            mD.marketDepth(mdi).totalAvailableLayAmount = CType(getVal(depthInfo(i + 2)), Double)
                        End If
                        If i + 3 <= depthInfo.Length - 1 Then
                            mD.marketDepth(mdi).totalBspBackAmount = CType(getVal(depthInfo(i + 3)), Double)
                        End If
                        If i + 4 <= depthInfo.Length - 1 Then
                            mD.marketDepth(mdi).totalBspLayAmount = CType(getVal(depthInfo(i + 4)), Double)
                        End If
                    Next


                Next

            End If

        Catch ex As Exception
            logDiagnostic(Nothing, "Error extracting market depth info:" & ex.ToString, Nothing)
        End Try

    End Sub


End Class
