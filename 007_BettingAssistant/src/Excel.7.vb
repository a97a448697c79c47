Imports System.Threading

Partial Public Class Excel

    ''' <summary>
    ''' The spreadsheet application, late bound: found by getWorksheets and released by
    ''' releaseExcel.
    ''' </summary>
    Private xl As Object
    ''' <summary>
    ''' The market sheet (tb.excelSheet) of the linked workbook.
    ''' </summary>
    Private xlWS As Object
    ''' <summary>
    ''' The market whose prices were last written to the sheet; "" before the first refresh.
    ''' </summary>
    Public lastRefreshedMarketId As String = ""
    ''' <summary>
    ''' The positions being closed by a CLOSE trigger, keyed by the trigger row's index; each holds
    ''' the FillOrUpdate that closes it. The row shows CLOSED once it is done.
    ''' </summary>
    Private closingIdxs As New Hashtable
    ''' <summary>
    ''' New refs of updated bets keyed by the old ref; the next refresh writes them over the old
    ''' ones.
    ''' </summary>
    Private updatedRefs As New Hashtable
    ''' <summary>
    ''' The matched and unmatched bets of the market as getData last read them.
    ''' </summary>
    Private currentBets() As MUBet

    ''' <summary>
    ''' Raised before an Excel UPDATE trigger changes a bet, and after it with the bet's new ref.
    ''' </summary>
    Public Shared Event updateBetBegin(ByVal oldRef As Long)
    Public Shared Event updateBetEnd(ByVal oldRef As Long, ByVal newRef As Long, ByVal newRefselecName As String, ByVal stakeIncreased As Boolean, ByVal persistenceChanged As Boolean)
    ''' <summary>
    ''' Raised for each bet an Excel CANCEL trigger cancels, unless -KO keeps its offset bets.
    ''' </summary>
    Public Shared Event betCancelled(ByVal id As Long)

    Private Delegate Sub updateStatusBarDeleg()

    ''' <summary>
    ''' One runner row of the sheet: BetsData's row of the same index.
    ''' </summary>
    Private Class ExcelPriceRow
        Public selectionName As String
        Public selectionId As Integer
    End Class

    Public Sub New()
        logRefs = New SortedList
        excelUpdateComplete = New ManualResetEvent(False)
        historicBetsProcessed = New ManualResetEvent(False)
        pricesData = New ArrayList
        betsData = New Hashtable
        prevMarketId = ""
        shouldChangeQuickPickWS = True
    End Sub

    ''' <summary>
    ''' The tab page the link serves. Setting it takes the tab's exchange client and listens to the
    ''' tab's quick pick list and to the historic time line; releaseExcel stops listening.
    ''' </summary>
    Public Property tb As betfairTabPage
        Get
            Return tb_
        End Get
        Set(value As betfairTabPage)
            tb_ = value
            bf = value.bf
            If Not IsNothing(bf) Then exchAPI = bf.exchApi
            AddHandler tb_.quickPickList.contentChanged, AddressOf quickPickListChanged
            AddHandler MainForm.historicTimeLineStopped, AddressOf historicTimeLineStopped
        End Set
    End Property

#Region "Cells"
    ''' <summary>
    ''' A cell value as text: "" for an empty cell.
    ''' </summary>
    Private Function Str1(ByVal v As Object) As String
        If IsNothing(v) OrElse IsDBNull(v) Then Return ""
        Return v.ToString
    End Function

    ''' <summary>
    ''' The A1 reference of a cell from its 1-based row and column: (2, 28) gives "AB2".
    ''' </summary>
    Private Function rowColToExcelRef(ByVal row As Integer, ByVal col As Integer) As String
        Dim letters As String = ""
        Do While col > 0
            letters = Chr(Asc("A") + (col - 1) Mod 26) & letters
            col = (col - 1) \ 26
        Loop
        Return letters & row.ToString
    End Function

    ''' <summary>
    ''' The 1-based row and column of an A1 reference ("$" signs allowed): "AB2" gives 2, 28.
    ''' </summary>
    Private Sub excelRefToRowCol(ByVal ref As String, ByRef row As Integer, ByRef col As Integer)
        col = 0
        row = 0
        For Each c As Char In UCase(Replace(ref, "$", ""))
            If Char.IsLetter(c) Then
                col = col * 26 + (Asc(c) - Asc("A") + 1)
            ElseIf Char.IsDigit(c) Then
                row = row * 10 + (Asc(c) - Asc("0"))
            End If
        Next
    End Sub

    ''' <summary>
    ''' Runs one call into the spreadsheet under the shared lock, retrying every 500 ms while it
    ''' reports itself busy. Other errors are logged and thrown.
    ''' </summary>
    Private Function excelCall(ByVal action As String, ByVal f As Func(Of Object)) As Object
        Do
            Try
                SyncLock Module1.excelCOMSync
                    Return f()
                End SyncLock
            Catch ex As Exception
                excelLog(action, ex.ToString)
                If InStr(ex.ToString, "RPC_E_SERVERCALL_RETRYLATER") = 0 And InStr(ex.ToString, "0x800AC472") = 0 Then Throw
            End Try
            Thread.Sleep(500)
        Loop
    End Function

    ''' <summary>
    ''' The range from ref1 to ref2 of the worksheet ws, or of the market sheet when ws is Nothing.
    ''' </summary>
    Private Function getXLRange(ByVal ref1 As String, ByVal ref2 As String, ByVal action As String, ByVal ws As Object) As Object
        If IsNothing(ws) Then ws = xlWS
        Return excelCall(action, Function() ws.Range(ref1, ref2))
    End Function

    ''' <summary>
    ''' The value of the cell at the 1-based row and column within the range.
    ''' </summary>
    Private Function getCellValue(ByVal xlRange As Object, ByVal row As Integer, ByVal col As Integer, ByVal action As String) As Object
        Return excelCall(action, Function() xlRange.Cells(row, col).Value)
    End Function

    ''' <summary>
    ''' The values of the range as a 1-based array, (1, 1) being its top left cell. On error the
    ''' message is returned in errMsg and the result is Nothing.
    ''' </summary>
    Private Function getCells(ByVal xlRange As Object, ByRef errMsg As String, ByVal action As String) As Object(,)
        errMsg = ""
        Try
            Dim v As Object = excelCall(action, Function() xlRange.Value)
            If TypeOf v Is Object(,) Then Return CType(v, Object(,))
            ' A one-cell range gives its value alone.
            Dim one As Object(,) = CType(xlCreateRangeArray(GetType(Object), 1, 1), Object(,))
            one(1, 1) = v
            Return one
        Catch ex As Exception
            errMsg = "Error reading Excel cells." & vbLf & ex.ToString
            Return Nothing
        End Try
    End Function
#End Region

#Region "Logs"
    ''' <summary>
    ''' Appends an error of a call into the spreadsheet to the Excel error log, with the time and
    ''' the action that failed.
    ''' </summary>
    Private Shared ReadOnly excelLogSync As New Object

    Private Sub excelLog(ByVal action As String, ByVal errText As String)
        Try
            SyncLock excelLogSync
                IO.File.AppendAllText(Module1.logPath & "\Excel_error_log.txt", Format(Now, "dd/MM/yyyy HH:mm:ss") & " " & action & ": " & errText & vbCrLf)
            End SyncLock
        Catch ex As Exception
        End Try
    End Sub

    Private Sub logD(ByVal msg As String)
        logDiagnostic(tb, msg, Nothing)
    End Sub

    Private Sub logDiag(ByVal msg As String)
        logDiagnostic(tb, "Excel: " & msg, Nothing)
    End Sub

    ''' <summary>
    ''' Logs a placement whose result is not final, with the request that gave it.
    ''' </summary>
    Private Sub logRequestError(ByVal req As PlaceExchBets, ByVal result As PlaceBetsResult)
        logDiagnostic(tb, "Excel bet request, ref:" & result.betId.ToString & ", result code:" & result.resultCode.ToString, req)
    End Sub
#End Region

#Region "Bets"
    ''' <summary>
    ''' Reads the market's bets into betsData, keyed by ref plus "M" for the matched part and "U"
    ''' for the unmatched part (a part matched several times adds up under one key), and the runner
    ''' rows into pricesData.
    ''' </summary>
    Private Sub getData()
        Dim resultCode As String = ""
        Dim bets() As MUBet = exchAPI.getCurrentBets(tb.currentMarketId, Nothing, Nothing, tb.ausMarket, tb, 30000, resultCode, False, False, tb.historicMarket)
        Dim data As New Hashtable
        If Not IsNothing(bets) Then
            For Each b As MUBet In bets
                If IsNothing(b) OrElse b.betId = 0 Then Continue For
                Dim key As String = b.betId.ToString & If(b.betStatus = BetStatusEnum.U, "U", "M")
                If data.ContainsKey(key) Then
                    Dim sum As MUBet = CType(data(key), MUBet).getClone
                    If sum.size + b.size > 0 Then sum.price = (sum.price * sum.size + b.price * b.size) / (sum.size + b.size)
                    sum.size += b.size
                    data(key) = sum
                Else
                    data.Add(key, b)
                End If
            Next
        End If
        Dim rows As New ArrayList
        For r As Integer = 0 To tb.BetsData.Rows.Count - 1
            Dim pr As New ExcelPriceRow
            pr.selectionName = tb.BetsData.Rows(r)("Selection").ToString
            pr.selectionId = CInt(Val(tb.BetsData.Rows(r)("SelectionId").ToString))
            rows.Add(pr)
        Next
        currentBets = bets
        betsData = data
        pricesData = rows
    End Sub

    ''' <summary>
    ''' The average odds and the money matched of a bet, over all its matched parts; 0 and 0 when
    ''' nothing is matched.
    ''' </summary>
    Private Sub getAverageOddsMatched(ByVal ref As String, ByRef averageOddsMatched As Decimal, ByRef moneyMatched As Decimal)
        averageOddsMatched = 0
        moneyMatched = 0
        Dim matched As MUBet = betsData(ref & "M")
        If Not IsNothing(matched) AndAlso matched.size > 0 Then
            moneyMatched = CDec(matched.size)
            averageOddsMatched = CDec(matched.price)
        End If
    End Sub

    ''' <summary>
    ''' The unmatched bets of the market on one selection, as a CANCEL trigger names them.
    ''' strategy "B" or "L" takes one side only, "EXIP" leaves out the bets kept in play.
    ''' </summary>
    Private Function unmatchedBetsOf(ByVal selectionName As String, ByVal strategy As String) As List(Of MUBet)
        Dim result As New List(Of MUBet)
        Dim selecId As Integer = -1
        For Each pr As ExcelPriceRow In pricesData
            If pr.selectionName = selectionName Then selecId = pr.selectionId
        Next
        For Each de As DictionaryEntry In betsData
            If Not CStr(de.Key).EndsWith("U") Then Continue For
            Dim b As MUBet = de.Value
            If selectionName <> "" And b.selectionId <> selecId Then Continue For
            If strategy = "B" And b.betType <> BetTypeEnum.B Then Continue For
            If strategy = "L" And b.betType <> BetTypeEnum.L Then Continue For
            If strategy = "EXIP" And b.betPersistenceType = BetPersistenceTypeEnum.IP Then Continue For
            result.Add(b)
        Next
        Return result
    End Function

    ''' <summary>
    ''' Cancels the bets given, all of their unmatched size. True when each one is cancelled (a bet
    ''' matched or lapsed meanwhile is not). cancelOffsets raises betCancelled for each, which
    ''' stops their tick offsets and stop losses.
    ''' </summary>
    Private Function cancelBets(ByVal bets As List(Of MUBet), ByVal desc As String, ByVal cancelOffsets As Boolean) As Boolean
        If bets.Count = 0 Then Return True
        Dim canc(bets.Count - 1) As CancelBets
        For i As Integer = 0 To bets.Count - 1
            canc(i) = New CancelBets
            canc(i).betId = bets(i).betId
            canc(i).cancelAmount = bets(i).size
        Next
        Dim resp As CancelBetsResp = bf.cancelBets(canc, tb.currentMarketId, False, 0, tb.ausMarket, 30000)
        If IsNothing(resp.betResults) Then Return False
        Dim success As Boolean = True
        For Each res As CancelBetsResult In resp.betResults
            logDiagnostic(tb, desc & ", ref:" & res.betId.ToString & ", result code:" & res.resultCode.ToString, Nothing)
            If res.resultCode = CancelBetsResultEnum.OK Or res.resultCode = CancelBetsResultEnum.REMAINING_CANCELLED Then
                If cancelOffsets Then RaiseEvent betCancelled(res.betId)
            Else
                success = False
            End If
        Next
        Return success
    End Function

    ''' <summary>
    ''' Cancels the unmatched size of one bet (CANCEL trigger).
    ''' </summary>
    Private Function cancelBetByRef(ByVal ref As String, ByVal size As Double, ByVal cancelOffsets As Boolean) As Boolean
        Try
            Dim b As New MUBet
            b.betId = CLng(ref)
            b.size = size
            Return cancelBets(New List(Of MUBet) From {b}, "Excel cancel bet", cancelOffsets)
        Catch ex As Exception
            logDiagnostic(tb, "Excel cancel bet error:" & ex.ToString, Nothing)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Cancels the unmatched bets of one selection, or of every selection when selectionName is
    ''' "" (CANCEL-ALL, -BACK, -LAY, -EXIP triggers).
    ''' </summary>
    Private Function cancelBetBySelection(ByVal selectionName As String, ByVal strategy As String, ByVal cancelOffsets As Boolean) As Boolean
        Try
            Return cancelBets(unmatchedBetsOf(selectionName, strategy), "Excel cancel selection bets", cancelOffsets)
        Catch ex As Exception
            logDiagnostic(tb, "Excel cancel selection bets error:" & ex.ToString, Nothing)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Cancels every unmatched bet of the market in one request (CANCEL-ALL-MARKET trigger).
    ''' </summary>
    Private Function cancelAllMarketBets(ByVal cancelOffsets As Boolean) As Boolean
        Try
            Dim bets As List(Of MUBet) = unmatchedBetsOf("", "")
            bf.cancelBetsByMarket(CInt(Val(tb.currentMarketId)), False, 0, tb.ausMarket, tb, 30000)
            If cancelOffsets Then
                For Each b As MUBet In bets
                    RaiseEvent betCancelled(b.betId)
                Next
            End If
            Return True
        Catch ex As Exception
            logDiagnostic(tb, "Excel cancel market bets error:" & ex.ToString, Nothing)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Sets up what a placed trigger bet asked for: a tick offset and/or stop loss (-T, -P, -TL,
    ''' -PL, -SL) and a fill-or-kill delay (-F with a value).
    ''' </summary>
    Private Sub createAutoBet(ByVal betParams As ExcelBetParams, ByVal i As Integer)
        Try
            Dim ref As Long = CLng(betParams.newRefs(i))
            If betParams.trigTickOffset(i) <> 0 Or betParams.trigFixedOffset(i) <> 0 Or betParams.trigStopLossTicks(i) <> 0 Or betParams.trigStopLossOdds(i) <> 0 Then
                Dim tickOffset As New TickOffset(ref, betParams.selec(i), betParams.selecName(i), betParams.betType(i), betParams.trigTickOffset(i),
                    betParams.trigAutoLevelIfWinPerc(i), betParams.trigAutoLevelIfLosePerc(i), 0, 100, betParams.trigTickAsPerc(i), betParams.keepBet(i),
                    betParams.trigInPlayAllowed(i), betParams.trigInPlayAllowed(i), betParams.trigFixedOffset(i), betParams.trigAutoLevel(i),
                    betParams.trigStopLossTicks(i), betParams.trigStopLossLevel(i), betParams.trigStopLossSliding(i), betParams.trigStopLossTicksAsPerc(i),
                    betParams.trigStopLossOdds(i), betParams.trigStopLossChase(i), betParams.trigStopLossChaseDelay(i), tb)
            End If
            If betParams.trigFillKill(i) > 0 And Not betParams.trigFillKillAPI(i) Then
                Dim fillOrKill As New FillOrKill(ref, betParams.trigFillKill(i), tb)
            End If
            If tb.logResults Then addLogRef(ref.ToString, tb.currentMarketId, tb.ausMarket, betParams.selecName(i), tb.currentMarket)
        Catch ex As Exception
            logDiagnostic(tb, "Excel auto bet error:" & ex.ToString, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Sends the UPDATE and UPDATESTAKE triggers (params is an ExcelUpdateBetParams, rows 1 up):
    ''' UPDATE moves a bet to the new odds (and the new stake when one is given), UPDATESTAKE
    ''' changes its stake only. The new refs are written by the next refresh.
    ''' </summary>
    Private Sub updateBetsThread(ByVal params As Object)
        Dim p As ExcelUpdateBetParams = params
        Try
            Dim upd As New List(Of UpdateBets)
            Dim names As New List(Of String)
            For n As Integer = 1 To p.upd_ref.Length - 1
                Dim ref As String = Replace(Str1(p.upd_ref(n)), "N", "")
                Dim old As MUBet = betsData(ref & "U")
                If IsNothing(old) Then Continue For
                Dim u As New UpdateBets
                u.betId = old.betId
                u.selectionId = old.selectionId
                u.handicap = old.handicap
                u.betType = old.betType
                u.oldBetPersistenceType = old.betPersistenceType
                u.newBetPersistenceType = old.betPersistenceType
                u.oldPrice = old.price
                u.oldSize = old.size
                If p.upd_stakeFlag(n) Then
                    u.newPrice = old.price
                    u.newSize = getVal(p.upd_newSize(n))
                Else
                    u.newPrice = getVal(p.upd_newPrice(n))
                    u.newSize = If(getVal(p.upd_newSize(n)) > 0, getVal(p.upd_newSize(n)), old.size)
                End If
                upd.Add(u)
                names.Add(p.upd_selecName(n))
                RaiseEvent updateBetBegin(u.betId)
            Next
            If upd.Count = 0 Then Exit Sub
            Dim resp As UpdateBetsResp = bf.updateBets(upd.ToArray, tb.currentMarketId, False, 0, tb.ausMarket, tb, 30000)
            For n As Integer = 0 To upd.Count - 1
                Dim newRef As Long = upd(n).betId
                If Not IsNothing(resp.betResults) AndAlso n < resp.betResults.Length AndAlso resp.betResults(n).success Then
                    If resp.betResults(n).newBetId.HasValue AndAlso resp.betResults(n).newBetId.Value <> 0 Then newRef = resp.betResults(n).newBetId.Value
                    SyncLock updatedRefs
                        updatedRefs(upd(n).betId.ToString) = newRef.ToString
                    End SyncLock
                End If
                logDiagnostic(tb, "Excel bet update, ref:" & upd(n).betId.ToString & ", new ref:" & newRef.ToString, Nothing)
                RaiseEvent updateBetEnd(upd(n).betId, newRef, names(n), upd(n).newSize > upd(n).oldSize, False)
            Next
        Catch ex As Exception
            logDiagnostic(tb, "Excel bet update error:" & ex.ToString, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Writes a new balance and exposure into the header cells after a trigger.
    ''' </summary>
    Private Sub updateBalanceCells()
        Try
            If Not tb.showBalanceInExcel Or tb.historicMarket Then Exit Sub
            BetfairBalance.updateBalanceThread()
            Dim row, col As Integer
            excelRefToRowCol(tb.excelCell, row, col)
            setCell(getXLRange(rowColToExcelRef(row + 1, col + 8), rowColToExcelRef(row + 1, col + 8), "Getting balance cell", Nothing), BetfairBalance.UKBalance.ToString, "Writing balance")
            setCell(getXLRange(rowColToExcelRef(row + 1, col + 11), rowColToExcelRef(row + 1, col + 11), "Getting exposure cell", Nothing), BetfairBalance.UKExposure.ToString, "Writing exposure")
        Catch ex As Exception
            logDiagnostic(tb, "Error updating Excel balance:" & ex.ToString, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Writes the ref of a tick offset or stop loss bet into the offset bet refs column of the row
    ''' holding the original bet (stop losses come as the original ref plus "S"). A partial offset
    ''' is added to the refs already there.
    ''' </summary>
    Public Sub addTickOffsetBetRef(ByVal ref As String, ByVal tickOffsetRef As String, ByVal selecName As String, ByVal partialOffsetBet As Boolean)
        If Not tb.includeOffsetBetRefsInExcel Or IsNothing(xlWS) Then Exit Sub
        SyncLock tb.excelSync
            Try
                Dim row, col, errCol As Integer
                Dim errMsg As String = ""
                excelRefToRowCol(tb.excelCell, row, col)
                errCol = col + 23 + optionalColumnIndex("OffsetBetRefs")
                Dim origRef As String = If(ref.EndsWith("S"), ref.Substring(0, ref.Length - 1), ref)
                Dim refs As Object(,) = getCells(getXLRange(rowColToExcelRef(row + 4, col + 19), rowColToExcelRef(row + 3 + Math.Max(numberRunners, 1), col + 19), "Reading bet refs", Nothing), errMsg, "Reading bet refs")
                If errMsg <> "" Then Throw New Exception(errMsg)
                For r As Integer = 1 To refs.GetUpperBound(0)
                    If Replace(Replace(Str1(refs(r, 1)), "P", ""), "N", "") = origRef Then
                        Dim cell As Object = getXLRange(rowColToExcelRef(row + 3 + r, errCol), rowColToExcelRef(row + 3 + r, errCol), "Getting offset bet ref cell", Nothing)
                        Dim prev As String = Str1(getCellValue(cell, 1, 1, "Reading offset bet refs"))
                        Dim v As String = tickOffsetRef
                        If partialOffsetBet And prev <> "" Then v = prev & ";" & tickOffsetRef
                        If ref.EndsWith("S") Then v = "S" & tickOffsetRef
                        setCell(cell, v, "Writing offset bet ref for " & selecName)
                        Exit For
                    End If
                Next
            Catch ex As Exception
                logDiagnostic(tb, "Error writing offset bet ref:" & ex.ToString, Nothing)
            End Try
        End SyncLock
    End Sub
#End Region

#Region "Refresh"
    ''' <summary>
    ''' The optional columns after P&L, in their order on the sheet, each with whether it is shown
    ''' and its width; blankSupplementaryColumns keeps the same order.
    ''' </summary>
    Private Function optionalColumns() As List(Of KeyValuePair(Of String, Integer))
        Dim c As New List(Of KeyValuePair(Of String, Integer))
        Dim add = Sub(name As String, shown As Boolean, width As Integer)
                      If shown Then c.Add(New KeyValuePair(Of String, Integer)(name, width))
                  End Sub
        add("SP", tb.includeSPInExcel, 1)
        add("RaceCardNr", tb.includeRaceCardNrInExcel, 1)
        add("Form", tb.includeFormInExcel, 1)
        add("DaysSinceLastRun", tb.includeDaysSinceLastRunInExcel, 1)
        add("Jockey", tb.includeJockeyInExcel, 1)
        add("Trainer", tb.includeTrainerInExcel, 1)
        add("Owner", tb.includeOwnerInExcel, 1)
        add("AgeWeight", tb.includeAgeWeightInExcel, 1)
        add("Bred", tb.includeBredInExcel, 1)
        add("Dam", tb.includeDamInExcel, 1)
        add("Sire", tb.includeSireInExcel, 1)
        add("DamSire", tb.includeDamSireInExcel, 1)
        add("ColourSex", tb.includeColourSexInExcel, 1)
        add("OfficialRating", tb.includeOfficialRatingInExcel, 1)
        add("ForecastPrice", tb.includeForecastPriceInExcel, 1)
        add("JockeyClaim", tb.includeJockeyClaimInExcel, 1)
        add("Wearing", tb.includeWearingInExcel, 1)
        add("StallDraw", tb.includeStallDrawInExcel, 1)
        add("OffsetMatchedFlag", tb.includeOffsetMatchedFlagInExcel, 1)
        add("OffsetBetRefs", tb.includeOffsetBetRefsInExcel, 1)
        add("AvgLastMatchedPrice", tb.includeAvgLastMatchedPriceInExcel, 1)
        add("DogMF", tb.includeDogMFInExcel, 1)
        add("SelecId", tb.includeSelecIdInExcel, 1)
        add("SilksURL", tb.includeSilksURLInExcel, 1)
        add("SilksDesc", tb.includeSilksDescInExcel, 1)
        add("LevelProfit", tb.includeLevelProfitInExcel, 1)
        add("TennisScores", tb.includeTennisScoresInExcel, 6)
        add("RaceStatus", tb.includeRaceStatusInExcel, 1)
        add("Result", tb.includeResultInExcel, 1)
        add("Going", tb.includeGoingInExcel, 1)
        If tb.includeTPDInExcel Then
            For Each name As String In {"Total distance (m)", "Distance to go (m)", "Running time (s)", "Leader distance (m)", "Metres back from leader", "Running order", "Speed", "Speed (course par)", "Smoothed velocity", "Speed of leader runner", "Speed of fastest runner", "Speed of slowest runner", "Stride frequency", "Stride frequency (course par)", "Progress", "Lng/Lat", "Lng/Lat (predicted in 1 second)", "Timestamp", "Timestamp ms", "Speed ranking", "Velocity fluctuation", "Velocity error", "Cadence error"}
                add(name, My.Settings.tpdExcelColumns.Contains(name), 1)
            Next
        End If
        Return c
    End Function

    ''' <summary>
    ''' The 1-based position of an optional column after the P&L column (P&L being 0), or 0 when
    ''' it is not shown.
    ''' </summary>
    Private Function optionalColumnIndex(ByVal name As String) As Integer
        Dim idx As Integer = 0
        For Each c In optionalColumns()
            If c.Key = name Then Return idx + 1
            idx += c.Value
        Next
        Return 0
    End Function

    ''' <summary>
    ''' Refreshes the sheet on a background thread: with triggersOnly just the trigger columns are
    ''' read and acted on, otherwise the header block and prices are written first.
    ''' </summary>
    Public Sub requestRefresh(ByVal triggersOnly As Boolean)
        Dim t As New Thread(AddressOf refreshThread)
        t.IsBackground = True
        t.Start(triggersOnly)
    End Sub

    ''' <summary>
    ''' One refresh of the sheet. The header block (4 rows) and one row per runner start at
    ''' tb.excelCell, 16 columns wide; the trigger columns follow: command, odds, stake, then bet
    ''' ref, trigger time, matched odds, matched stake, P&L and the optional columns.
    ''' excelUpdateComplete is set when it ends.
    ''' </summary>
    Private Sub refreshThread(ByVal triggersOnly As Object)
        SyncLock tb.excelSync
            Try
                bf = tb.bf
                exchAPI = bf.exchApi
                getWorksheets()
                If IsNothing(xlWS) Then Exit Try
                If shouldChangeQuickPickWS And tb.excelExportQuickPick Then exportQuickPickList()
                getData()
                If tb.excelLogMyBets And Not IsNothing(myBetsWS) Then writeMyBets()
                Dim row, col As Integer
                Dim errMsg As String = ""
                excelRefToRowCol(tb.excelCell, row, col)
                updateAfterMarketChanged = (lastRefreshedMarketId <> tb.currentMarketId) Or firstRefreshAfterLinked
                If updateAfterMarketChanged Then currentRaceType = ""
                currentMarketId = tb.currentMarketId
                numberRunners = tb.BetsData.Rows.Count
                Dim triggColCount As Integer = 7
                For Each c In optionalColumns()
                    triggColCount += c.Value
                Next

                If Not CBool(triggersOnly) Then
                    totalMatched = 0
                    For r As Integer = 0 To numberRunners - 1
                        totalMatched += getVal(tb.BetsData.Rows(r)("totalMatched").ToString)
                    Next
                    Dim wCells(numberRunners + 3, 15) As Object
                    Dim xlRange As Object = getXLRange(rowColToExcelRef(row, col), rowColToExcelRef(row + numberRunners + 3, col + 15), "Getting prices range", Nothing)
                    setColumnHeaders(wCells, xlRange)
                    setOddsCells(wCells)
                    errMsg = setCells(xlRange, wCells, "Writing prices")
                    If errMsg <> "" Then Throw New Exception(errMsg)
                    Dim xlRange1 As Object = getXLRange(rowColToExcelRef(row + numberRunners + 4, col), rowColToExcelRef(row + numberRunners + 4, col), "Getting cell below last selection", Nothing)
                    removeSurplusRows(xlRange1, triggColCount, row, col, errMsg)
                    If numberRunners > 0 Then
                        Dim xlRange3 As Object = Nothing
                        blankSupplementaryColumns(xlRange3, wCells, triggColCount, errMsg)
                    End If
                End If

                If tb.enableTriggeredBetting And numberRunners > 0 Then processTriggers(row, col)

                lastRefreshedMarketId = tb.currentMarketId
                firstRefreshAfterLinked = False
                updateAfterMarketChanged = False
            Catch ex As Exception
                excelLog("Refresh", ex.ToString)
                logDiagnostic(tb, "Excel refresh error:" & ex.ToString, Nothing)
            End Try
        End SyncLock
        excelUpdateComplete.Set()
    End Sub

    ''' <summary>
    ''' Reads the trigger columns of every runner row, brings the bet refs, matched odds, stakes
    ''' and P&L up to date, acts on the triggers and writes the results back.
    ''' </summary>
    Private Sub processTriggers(ByVal row As Integer, ByVal col As Integer)
        Dim errMsg As String = ""
        Dim lastRow As Integer = row + 3 + numberRunners
        Dim trigRange As Object = getXLRange(rowColToExcelRef(row + 4, col + 16), rowColToExcelRef(lastRow, col + 19), "Getting trigger range", Nothing)
        Dim wCellsT As Object(,) = getCells(trigRange, errMsg, "Reading triggers")
        If errMsg <> "" Then Throw New Exception(errMsg)
        Dim refRange As Object = getXLRange(rowColToExcelRef(row + 4, col + 19), rowColToExcelRef(lastRow, col + 23), "Getting bet ref range", Nothing)
        Dim wCellsT1 As Object(,) = getCells(refRange, errMsg, "Reading bet refs")
        If errMsg <> "" Then Throw New Exception(errMsg)

        Dim betParams As ExcelBetParams = Nothing
        Dim updateBetParams As ExcelUpdateBetParams = Nothing
        Dim betNo, updateBetNo As Integer
        Dim triggerError As Boolean
        For r As Integer = 0 To numberRunners - 1
            Dim ref As String = ""
            Dim offsetMatchedFlag As String = ""
            ' A ref that an update replaced is written over with the new one, markers kept.
            SyncLock updatedRefs
                Dim shown As String = Str1(Replace(Replace(Replace(Str1(wCellsT1(r + 1, 1)), "PENDING_", ""), "P", ""), "N", ""))
                If updatedRefs.ContainsKey(shown) Then
                    wCellsT1(r + 1, 1) = Replace(Replace(Str1(wCellsT1(r + 1, 1)), "PENDING_", ""), shown, updatedRefs(shown))
                    updatedRefs.Remove(shown)
                End If
            End SyncLock
            If closingIdxs.ContainsKey(r.ToString) AndAlso CType(closingIdxs(r.ToString), FillOrUpdate).completed Then
                wCellsT1(r + 1, 1) = "CLOSED"
                closingIdxs.Remove(r.ToString)
            End If
            updateAverageOddsMatched(wCellsT1, r, ref)
            updateProfitAndLoss(wCellsT1, r, r)
            ' The trigger's own column 4 is the bet ref column, as just brought up to date.
            wCellsT(r + 1, 4) = wCellsT1(r + 1, 1)
            processTrigger(wCellsT1, wCellsT, r, r, triggerError, betParams, updateBetParams, betNo, updateBetNo, offsetMatchedFlag)
        Next

        If betNo > 0 Then
            betPlacementPending = True
            multiBet(betParams, 1, betNo)
            betPlacementPending = False
            For i As Integer = 1 To betNo
                Dim r As Integer = betParams.trigRowNr(i)
                If betParams.multiErrorMsg(i) <> "" Then
                    wCellsT1(r + 1, 1) = "ERROR_" & betParams.multiErrorMsg(i)
                Else
                    wCellsT1(r + 1, 1) = betParams.newRefs(i)
                    wCellsT1(r + 1, 3) = betParams.matchedPrices(i)
                    wCellsT1(r + 1, 4) = betParams.matchedStakes(i)
                End If
            Next
        End If
        If updateBetNo > 0 Then updateBets(updateBetParams)

        errMsg = setCells(refRange, wCellsT1, "Writing bet refs")
        If errMsg <> "" Then Throw New Exception(errMsg)
    End Sub

    ''' <summary>
    ''' Reads the refresh rate cell (right of "Refresh rate(...):"): a number of seconds there
    ''' becomes the tab's refresh rate. params is further trigger text read with it.
    ''' </summary>
    Private Sub processSpecialTriggers(ByVal o As Object, ByVal params As String)
        Try
            Dim trigger As String = Str1(getCellValue(o, 1, 1, "Reading refresh rate cell")) & params
            If trigger = "" Or Not IsNumeric(trigger) Then Exit Sub
            Dim newRate As Decimal = getVal(trigger)
            If newRate > 0 And newRate <> tb.currentRefreshRate Then
                logDiagnostic(tb, "Excel refresh rate trigger:" & trigger, Nothing)
                MainForm.Invoke(Sub() tb.refreshRate.Value = newRate)
            End If
        Catch ex As Exception
            logDiagnostic(tb, "Error reading Excel refresh rate trigger:" & ex.ToString, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Writes the tab's quick pick list (event name and start time a row, from row 1) to the
    ''' "&lt;sheet&gt;_QuickPickList" sheet, clearing the rows below it.
    ''' </summary>
    Private Sub exportQuickPickList()
        Try
            If IsNothing(quickPickWS) Then Exit Sub
            Dim items As ListBox.ObjectCollection = tb.quickPickList.Items
            Dim n As Integer = items.Count
            Dim values(n + 99, 1) As Object
            For i As Integer = 0 To n - 1
                Dim node As eventTreeNode = items(i)
                values(i, 0) = node.bfEvent.eventName
                values(i, 1) = Format(node.bfEvent.startTime, "HH:mm:ss")
            Next
            Dim errMsg As String = setCells(getXLRange("A1", rowColToExcelRef(n + 100, 2), "Getting quick pick range", quickPickWS), values, "Writing quick pick list")
            If errMsg = "" Then shouldChangeQuickPickWS = False
        Catch ex As Exception
            logDiagnostic(tb, "Error exporting quick pick list:" & ex.ToString, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Rows of bets that the MyBets sheet shows below its heading row.
    ''' </summary>
    Private myBetsRows As Integer

    ''' <summary>
    ''' Writes the market's current bets, as getData read them, to the MyBets sheet: a heading row,
    ''' then a bet a row (a bet's matched and unmatched parts on rows of their own). The rows that
    ''' earlier bets left below them are blanked.
    ''' </summary>
    Private Sub writeMyBets()
        Dim bets As New List(Of MUBet)
        If Not IsNothing(currentBets) Then bets.AddRange(currentBets.Where(Function(b) Not IsNothing(b) AndAlso b.betId <> 0))
        Dim n As Integer = Math.Max(bets.Count, myBetsRows)
        Dim values(n, 7) As Object
        Dim headings() As String = {"Bet ref", "Selection", "Type", "Odds", "Stake", "Status", "Placed", "Market"}
        For c As Integer = 0 To 7
            values(0, c) = headings(c)
        Next
        For i As Integer = 0 To bets.Count - 1
            Dim b As MUBet = bets(i)
            Dim name As String = b.selectionName
            For Each pr As ExcelPriceRow In pricesData
                If pr.selectionId = b.selectionId Then name = pr.selectionName
            Next
            values(i + 1, 0) = b.betId.ToString
            values(i + 1, 1) = "'" & name
            values(i + 1, 2) = b.betType.ToString
            values(i + 1, 3) = b.price
            values(i + 1, 4) = b.size
            values(i + 1, 5) = If(b.betStatus = BetStatusEnum.U, "Unmatched", "Matched")
            values(i + 1, 6) = Format(b.placedDate, "HH:mm:ss")
            values(i + 1, 7) = tb.currentMarket
        Next
        Dim errMsg As String = setCells(getXLRange("A1", rowColToExcelRef(n + 1, 8), "Getting my bets range", myBetsWS), values, "Writing my bets")
        If errMsg <> "" Then Throw New Exception(errMsg)
        myBetsRows = bets.Count
    End Sub

    ''' <summary>
    ''' What the link reaches, step by step (Excel Connection Problem Diagnosis): the spreadsheet
    ''' application, its open workbooks, the linked workbook's sheets and the top left cell.
    ''' </summary>
    Public Function connectionDiagnosis() As String
        Dim report As New Text.StringBuilder
        report.AppendLine("Workbook: " & tb.excelWorkBook & "  Sheet: " & tb.excelSheet & "  Top left cell: " & tb.excelCell)
        If tb.excelFileName <> "" Then report.AppendLine("Workbook file: " & tb.excelFileName)
        Try
            SyncLock Module1.excelCOMSync
                Dim app As Object
                If tb.excelFileName = "" Then
                    app = GetObject(, "Excel.Application")
                Else
                    app = GetObject(tb.excelFileName).Application
                End If
                report.AppendLine("Excel application: found")
                ' Lists the workbooks or sheets of a collection and returns the one of that name.
                Dim listAndFind = Function(items As Object, kind As String, name As String) As Object
                                      Dim found As Object = Nothing
                                      For i As Integer = 1 To items.Count
                                          report.AppendLine(kind & ": " & items.Item(i).Name)
                                          If items.Item(i).Name = name Then found = items.Item(i)
                                      Next
                                      Return found
                                  End Function
                Dim book As Object = listAndFind(app.Workbooks, "Open workbook", tb.excelWorkBook)
                If IsNothing(book) Then
                    report.AppendLine("The workbook " & tb.excelWorkBook & " is not open.")
                Else
                    Dim sheet As Object = listAndFind(book.Worksheets, "Sheet", tb.excelSheet)
                    If IsNothing(sheet) Then
                        report.AppendLine("The workbook has no sheet " & tb.excelSheet & ".")
                    Else
                        report.AppendLine("Top left cell " & tb.excelCell & ": " & Str1(sheet.Range(tb.excelCell).Value))
                    End If
                End If
            End SyncLock
        Catch ex As Exception
            report.AppendLine("Error: " & ex.Message)
            excelLog("Connection diagnosis", ex.ToString)
        End Try
        report.AppendLine("Last refreshed market: " & lastRefreshedMarketId)
        Return report.ToString
    End Function

    ''' <summary>
    ''' The tab's quick pick list changed: the next refresh writes it out again.
    ''' </summary>
    Private Sub quickPickListChanged()
        shouldChangeQuickPickWS = True
    End Sub

    ''' <summary>
    ''' The historic replay stopped: releases whatever waits for bets or a refresh of this link.
    ''' </summary>
    Private Sub historicTimeLineStopped()
        betPlacementPending = False
        historicBetsProcessed.Set()
        excelUpdateComplete.Set()
    End Sub
#End Region

End Class
