' Processes one spreadsheet trigger row for the active market: it reads the command, odds and
' stake cells, and writes status, reference and time text back to a parallel set of cells. BACK
' and LAY triggers are queued in ExcelBetParams, and UPDATE triggers in ExcelUpdateBetParams, with
' the caller's running counters advanced. CANCEL, CLOSE, CASHOUT and LAYFIELD act at once through
' cancel helpers, closingIdxs, the exchange API or tb.layField. Suffixes such as -IP, -SP, -SL, -F
' and -T are stripped from a working copy of the command in a fixed order, and their values feed
' every bet queued from the row. The row's existing status text decides which triggers may fire,
' so results written back stop the same trigger from repeating on later passes.
Partial Public Class Excel
    ''' <summary>
    ''' wCellsT supplies the command (column 1), odds (column 2), stakes (column 3) and a blocking
    ''' column 4, all for row r + 1. wCellsT1 holds the status/reference and time cells that get
    ''' written. betParams, updateBetParams, betNo and updateBetNo are shared with the caller across
    ''' rows, so queued entries accumulate. triggerError is only ever set to True here.
    ''' </summary>
    Private Sub processTrigger(ByVal wCellsT1 As Object, ByRef wCellsT As Object,
                               ByVal r As Integer, ByVal id As Integer, ByRef triggerError As Boolean,
                               ByRef betParams As ExcelBetParams, ByRef updateBetParams As ExcelUpdateBetParams,
                               ByRef betNo As Integer, ByRef updateBetNo As Integer, ByRef offsetMatchedFlag As String)
        Try
            ' Keep-bet code passed on with each bet: 0 with no flag, 1 for -IP, 2 for -SP, 3 for
            ' -IPC and 4 for -SPC. The SP checks run after the IP checks, so an SP code wins when
            ' both are present.
            Dim kb As Byte = 0
            Dim w0 As String = Str1(wCellsT(r + 1, 1))
            ' cmd is the copy that loses its suffixes as they are parsed; w0 keeps the full text
            ' for status decisions, descriptions and logs.
            Dim cmd As String = w0
            ' Starts True so that plain triggers, and replace triggers on a row with an empty
            ' status, are allowed to place.
            Dim cancelSuccess As Boolean = True
            ' Set when the offset is given with -P or -PL instead of -T or -TL, and passed on as
            ' trigTickAsPerc.
            Dim percentagePossible As Boolean = False

            Dim splitBack() As String = Nothing
            Dim splitLay() As String = Nothing
            Dim i As Integer
            Dim posScan As Integer
            ' Current status/reference text of the row. Whether it is empty, starts with PENDING
            ' or ERROR, or contains the letters P or N decides which triggers may act.
            Dim ref0 As String = Str1(wCellsT1(r + 1, 1))
            ' Plain BACK, LAY and LAYFIELD triggers fire only while column 4 of the trigger row is
            ' empty. CLEAR, updates, replace, cancel, close and cashout commands pass whatever
            ' column 4 holds.
            If (Str1(wCellsT(r + 1, 4)) = "") Or (w0 = "CLEAR") Or (w0 = "UPDATE") Or (w0 = "UPDATESTAKE") _
                Or (Mid(w0, 1, 5) = "BACKR") Or (Mid(w0, 1, 4) = "LAYR") _
                Or InStr(w0, "CANCEL") <> 0 Or InStr(w0, "CLOSE") <> 0 Or InStr(w0, "CASHOUT") <> 0 Then

                ' CLEAR passes the outer gate but not this test, so it goes straight to the CLEAR
                ' block with cmd still equal to w0. The "LAY" prefix test also covers LAYR, LAYSP
                ' and LAYFIELD.
                If (Mid(w0, 1, 4) = "BACK") Or (Mid(w0, 1, 3) = "LAY") Or (w0 = "LAYFIELD") _
                    Or (w0 = "UPDATE") Or (w0 = "UPDATESTAKE") Or InStr(w0, "CANCEL") <> 0 Or InStr(w0, "CLOSE") <> 0 _
                    Or InStr(w0, "CASHOUT") <> 0 Then

                    ' A replace trigger on a row whose status holds a plain reference first
                    ' cancels that bet. The bet is looked up under the reference plus "U". If it
                    ' is not found, cancelSuccess becomes False and no new bet is queued. An empty
                    ' status skips the cancel, so BACKR or LAYR behaves as a first placement.
                    If ((Mid(w0, 1, 5) = "BACKR") Or (Mid(w0, 1, 4) = "LAYR")) And InStr(ref0, "P") = 0 And InStr(ref0, "N") = 0 AndAlso ref0 <> "" Then
                        Dim offsetBet As MUBet = Nothing
                        Dim offsetRef As String = ref0 & "U"
                        If betsData.ContainsKey(offsetRef) Then
                            offsetBet = betsData(offsetRef)
                        End If
                        If Not IsNothing(offsetBet) Then

                            ' The cancel runs through a PlaceBets instance, and its
                            ' cancelBetSuccess flag is read straight after cancelBetByRef returns.
                            Dim pb As New PlaceBets
                            pb.tabPage = tb
                            pb.ref = ref0
                            pb.ausMarket = tb.ausMarket
                            pb.betDesc = "Excel cancel bet before replace"
                            pb.cancelBetByRef()
                            cancelSuccess = pb.cancelBetSuccess
                        Else
                            cancelSuccess = False
                        End If
                    End If

                    ' Bet and update triggers mark the row before any suffix parsing. Cancel,
                    ' close and cashout write their own statuses later in the Select.
                    If InStr(w0, "CANCEL") = 0 And InStr(w0, "CLOSE") = 0 And InStr(w0, "CASHOUT") = 0 Then

                        If ((Mid(w0, 1, 5) = "BACKR") Or (Mid(w0, 1, 4) = "LAYR")) Then
                            ' After a failed pre-cancel the status keeps the old reference rather
                            ' than showing PENDINGR.
                            If InStr(ref0, "P") = 0 And InStr(ref0, "N") = 0 Then
                                If cancelSuccess Then
                                    wCellsT1(r + 1, 1) = "PENDINGR"
                                End If
                            End If
                        ElseIf (Mid(w0, 1, 6) = "UPDATE") Then
                            If (My.Settings.excelBetsAsync = True) And InStr(ref0, "N") = 0 And ref0 <> "" Then
                                wCellsT1(r + 1, 1) = "PENDING_" & ref0
                            End If
                        Else
                            ' Every other bet command, including BACK, LAY, the SP forms and
                            ' LAYFIELD with any suffixes, gets plain PENDING.
                            wCellsT1(r + 1, 1) = "PENDING"
                        End If

                    End If

                    ' handle bets
                    Dim banktomatch As Integer = 0
                    ' -1 means no -F given. 0 together with fillkillAPI means the exchange's own
                    ' fill-or-kill. A positive value comes from -F followed by a number.
                    Dim fillkills As Decimal = 0
                    Dim autoLevel As Boolean = False
                    Dim fillkillAPI As Boolean
                    ' Default thresholds for the auto-level options, replaced by the numbers after
                    ' IFL and IFW.
                    Dim probMaxLoseTicks As Integer = 100
                    Dim probMaxLoseTicksWin As Integer = 100

                    Dim SLticks As Integer = 0
                    Dim stoplossOddsVal As Decimal = 0
                    Dim SLsliding As Boolean = False

                    Dim SLlevel As Boolean = False
                    Dim SLchasing As Boolean = False
                    Dim SLchaseDelay As Decimal = 1
                    Dim parm As String
                    Dim InPlayAllowed As Boolean = True
                    Dim SLPercentage As Boolean = False
                    Dim stoplossOddsValExpr As String = ""

                    fillkills = -1
                    fillkillAPI = False
                    banktomatch = 0
                    autoLevel = False
                    ' Flags removed with Replace can sit anywhere in the command. -IPX stops the
                    ' bet from being placed while the market is in play.
                    i = InStr(cmd, "-IPX")
                    If i <> 0 Then
                        InPlayAllowed = False
                        cmd = Replace(cmd, "-IPX", "")
                    End If

                    ' -IPC is tested before -IP because -IP also matches inside -IPC and would
                    ' leave a stray "C" behind.
                    i = InStr(cmd, "-IPC")
                    If i <> 0 Then
                        kb = 3 'keepBet
                        cmd = Replace(cmd, "-IPC", "")
                    Else
                        i = InStr(cmd, "-IP")
                        If i <> 0 Then
                            kb = 1 'keepBet
                            cmd = Replace(cmd, "-IP", "")
                        End If
                    End If

                    ' -SPC is tested before -SP for the same reason.
                    i = InStr(cmd, "-SPC")
                    If i <> 0 Then
                        kb = 4 'keepBet
                        cmd = Replace(cmd, "-SPC", "")
                    Else
                        i = InStr(cmd, "-SP")
                        If i <> 0 Then
                            kb = 2 'keepBet
                            cmd = Replace(cmd, "-SP", "")
                        End If
                    End If

                    ' Everything after the first -SL is taken as the stop-loss spec, so -SL has to
                    ' be the last suffix. For example, "BACK-T2-SL5" yields 5 ticks and leaves
                    ' "BACK-T2" for the later parsers.
                    If InStr(cmd, "-SL") <> 0 Then
                        i = InStr(cmd, "-SL") + 3
                        stoplossOddsValExpr = Mid(cmd, i)
                        ' check if we have '-SLC', which turns on chasing with an optional delay
                        If InStr(stoplossOddsValExpr, "-SLC") <> 0 Then
                            Dim t1 As String = getParam(stoplossOddsValExpr, "-SLC")
                            If t1 <> "" Then
                                SLchaseDelay = getVal(t1)
                            End If
                            stoplossOddsValExpr = Replace(stoplossOddsValExpr, "-SLC", "")
                            SLchasing = True
                        End If
                        ' A further "-SL" inside the tail selects sliding plus level. The "-S",
                        ' "-LC" and "-L" checks below can override these flags, and the last
                        ' matching check wins.
                        If InStr(stoplossOddsValExpr, "-SL") <> 0 Then
                            stoplossOddsValExpr = Replace(stoplossOddsValExpr, "-SL", "")
                            SLsliding = True
                            SLlevel = True
                        End If

                        If InStr(stoplossOddsValExpr, "-S") <> 0 Then
                            stoplossOddsValExpr = Replace(stoplossOddsValExpr, "-S", "")
                            SLsliding = True
                            SLlevel = False
                        End If
                        ' -LC is tested before -L so that its "C" does not remain in the value
                        ' text.
                        If InStr(stoplossOddsValExpr, "-LC") <> 0 Then
                            stoplossOddsValExpr = Replace(stoplossOddsValExpr, "-LC", "")
                            SLsliding = False
                            SLlevel = True
                            SLchasing = True
                        End If

                        If InStr(stoplossOddsValExpr, "-L") <> 0 Then
                            stoplossOddsValExpr = Replace(stoplossOddsValExpr, "-L", "")
                            SLsliding = False
                            SLlevel = True
                        End If
                        If Right(stoplossOddsValExpr, 1) = "P" Then ' checks if the stoploss value is a percentage
                            SLPercentage = True
                            stoplossOddsValExpr = Replace(stoplossOddsValExpr, "P", "")
                        End If
                        ' An F prefix gives fixed stop-loss odds: "F1.5" gives stoplossOddsVal 1.5
                        ' from getVal and leaves SLticks at 0. Otherwise Val reads leading digits,
                        ' so "5" gives 5 ticks.
                        If Mid(stoplossOddsValExpr, 1, 1) = "F" Then
                            stoplossOddsVal = getVal(Mid(stoplossOddsValExpr, 2))
                        Else
                            SLticks = CInt(Val(stoplossOddsValExpr))
                        End If
                        ' Position i - 4 is the character before the dash. In "BACK-T2-SL5", -SL
                        ' is at 8, i is 11, and the first 7 characters "BACK-T2" are kept.
                        cmd = Mid(cmd, 1, i - 4)
                        If SLticks = 0 Then
                            SLPercentage = False
                        End If
                    End If
                    ' -F also takes everything after it. Because -SL has already been cut off, -F
                    ' is expected after any -T or -P part. "BACK-F10" gives fillkills 10 via
                    ' getVal and cmd "BACK". A bare "-F" selects the API fill-or-kill.
                    i = InStr(cmd, "-F")
                    If i <> 0 Then
                        i = i + 2
                        parm = Mid(cmd, i, Len(cmd) - i + 1)
                        If parm = "" Then
                            fillkills = 0
                            fillkillAPI = True
                        Else
                            fillkills = getVal(parm)
                            fillkillAPI = False
                        End If
                        cmd = Mid(cmd, 1, i - 3)
                    End If

                    Dim bankToMatchOffset As Decimal = 0
                    Dim offsetExpr As String
                    ' The IFL and IFW numbers are cut out of cmd first, so the text after -TL or
                    ' -PL holds only the offset value.
                    If (InStr(cmd, "-TL") <> 0) Or (InStr(cmd, "-PL") <> 0) Then
                        i = InStr(cmd, "IFL")
                        If i <> 0 Then
                            i = i + 3
                            posScan = i - 1
                            ' Finds the first character after IFL that is not a digit, or the end
                            ' of the string. For "BACK-TL2IFL30", IFL is at 9 and i is 12. The
                            ' scan ends at 13 = Len, which is bumped to 14, so Mid(12, 2) gives
                            ' "30".
                            Do
                                posScan = posScan + 1
                            Loop Until (posScan = Len(cmd)) Or (Char.IsNumber(cmd(posScan - 1)) = False)
                            If posScan = Len(cmd) Then posScan = posScan + 1
                            probMaxLoseTicks = CInt(Val(Mid(cmd, i, posScan - i)))
                            ' i - 4 is the zero-based index of the "I" in IFL, and the count
                            ' covers "IFL" plus its digits. In the example, Remove(8, 5) leaves
                            ' "BACK-TL2".
                            cmd = cmd.Remove(i - 4, posScan - i + 3)
                        End If
                        i = InStr(cmd, "IFW")
                        If i <> 0 Then
                            i = i + 3
                            posScan = i - 1
                            Do
                                posScan = posScan + 1
                            Loop Until (posScan = Len(cmd)) Or (Char.IsNumber(cmd(posScan - 1)) = False)
                            If posScan = Len(cmd) Then posScan = posScan + 1
                            probMaxLoseTicksWin = CInt(Val(Mid(cmd, i, posScan - i)))
                            cmd = cmd.Remove(i - 4, posScan - i + 3)
                        End If
                        ' -TL is preferred. Only when it is missing is -PL used, and the offset is
                        ' then treated as a percentage.
                        i = InStr(cmd, "-TL")
                        If i = 0 Then
                            i = InStr(cmd, "-PL")
                            percentagePossible = True
                        End If
                        i = i + 3
                        offsetExpr = Mid(cmd, i, Len(cmd) - i + 1)
                        ' An F prefix gives a fixed offset through getVal; otherwise Val reads
                        ' whole ticks, e.g. "2" gives banktomatch 2.
                        If Mid(offsetExpr, 1, 1) = "F" Then
                            bankToMatchOffset = getVal(Mid(offsetExpr, 2))
                        Else
                            banktomatch = CInt(Val(offsetExpr))
                        End If
                        ' Cuts the command back to before the dash and enables auto-level for
                        ' every bet queued from this row.
                        cmd = Mid(cmd, 1, i - 4)
                        autoLevel = True
                    Else
                        ' Plain offset without auto-level. The -IP and -SP flags are already
                        ' removed, so a remaining "-P" means a percentage offset. "BACK-T3" gives
                        ' banktomatch 3 and cmd "BACK".
                        If (InStr(cmd, "-T") <> 0) Or (InStr(cmd, "-P") <> 0) Then
                            i = InStr(cmd, "-T")
                            If i = 0 Then
                                i = InStr(cmd, "-P")
                                percentagePossible = True
                            End If
                            i = i + 2
                            offsetExpr = Mid(cmd, i, Len(cmd) - i + 1)
                            If Mid(offsetExpr, 1, 1) = "F" Then
                                bankToMatchOffset = getVal(Mid(offsetExpr, 2))
                            Else
                                banktomatch = CInt(Val(offsetExpr))
                            End If
                            cmd = Mid(cmd, 1, i - 3)
                        End If
                    End If

                    ' Line markets drop tick and fixed offsets and both stop-loss values.
                    ' Auto-level, fill-or-kill and the keep-bet code are left as parsed.
                    If tb.lineMarket Then
                        banktomatch = 0
                        SLticks = 0
                        stoplossOddsVal = 0
                        bankToMatchOffset = 0
                    End If

                    Dim cancelAll As Boolean = False
                    Dim cancelAllBack As Boolean = False
                    Dim cancelAllLay As Boolean = False
                    Dim cancelAllExIP As Boolean = False
                    Dim cancelAllMarket As Boolean = False
                    Dim cancelKillBet As Boolean = False

                    ' A trailing -KO is removed and recorded. The cancel helpers receive the
                    ' negated flag as their last argument.
                    If Mid(cmd, 1, 6) = "CANCEL" And Right(cmd, 3) = "-KO" Then
                        cmd = Replace(cmd, "-KO", "")
                        cancelKillBet = True
                    End If

                    ' Each CANCEL-ALL form is reduced to CANCEL with a flag recording its scope.
                    ' The -EXIP form also sets cancelAll.
                    If cmd = "CANCEL-ALL" Then
                        cancelAll = True
                        cmd = "CANCEL"
                    End If

                    If cmd = "CANCEL-ALL-MARKET" Then
                        cancelAllMarket = True
                        cmd = "CANCEL"
                    End If

                    If cmd = "CANCEL-ALL-EXIP" Then
                        cancelAll = True
                        cancelAllExIP = True
                        cmd = "CANCEL"
                    End If

                    If cmd = "CANCEL-ALL-BACK" Then
                        cancelAllBack = True
                        cmd = "CANCEL"
                    End If
                    If cmd = "CANCEL-ALL-LAY" Then
                        cancelAllLay = True
                        cmd = "CANCEL"
                    End If

                    Dim cashoutSport As String = ""
                    ' Text after the first dash is the auto-cashout level, e.g. "CASHOUT-5" gives
                    ' "5". A bare CASHOUT leaves an empty level, which fails IsNumeric below, so
                    ' nothing is done.
                    If Mid(cmd, 1, 7) = "CASHOUT" Then
                        i = InStr(cmd, "-")
                        If i <> 0 Then
                            cashoutSport = Mid(cmd, i + 1)
                            cmd = Mid(cmd, 1, i - 1)
                        Else
                            cashoutSport = ""
                            cmd = "CASHOUT"
                        End If
                    End If

                    ' cmd is now the bare command. Text that still carries leftover characters
                    ' matches no case, so only the status written above applies.
                    Select Case cmd
                        Case "BACK", "BACKR", "BACKSP"

                            ' A back trigger needs a status without P or N. For BACKR it also
                            ' needs the earlier cancel to have succeeded.
                            If (InStr(ref0, "P") = 0 And InStr(ref0, "N") = 0) Then
                                ' back trigger
                                If cancelSuccess Then
                                    Try
                                        ' Odds and stakes are "|"-separated lists paired by
                                        ' position. Odds "2.5|3" with stakes "10|5" queue two
                                        ' bets.
                                        splitBack = Split(wCellsT(r + 1, 2).ToString, "|")
                                        splitLay = Split(wCellsT(r + 1, 3).ToString, "|")
                                    Catch ex As Exception
                                        triggerError = True
                                        wCellsT1(r + 1, 1) = "ERROR_READING_ODDS_OR_STAKE"
                                    End Try
                                    ' Lists of unequal length mark the row as an error and queue
                                    ' nothing.
                                    If splitBack.Length = splitLay.Length Then
                                        ' betParams is created on first use and kept by the
                                        ' caller. betNo is the running count across rows, and
                                        ' resizeParams grows the arrays to hold slot betNo.
                                        If IsNothing(betParams) Then betParams = New ExcelBetParams
                                        For i = 0 To splitBack.Length - 1
                                            Dim newStake As Decimal = getVal(splitLay(i))
                                            ' This rounded price is used only for validation, with
                                            ' the rounding setting off. The stored trigOdds uses
                                            ' My.Settings.excelTriggerRoundNearestOdds instead.
                                            Dim newOdd As Decimal = getVal(getNearestOdds(getVal(splitBack(i)), 2, tb.asianMarket, False, tb.lineMarket, tb.lineMarketMinUnit, tb.lineMarketMaxUnit, tb.lineMarketInterval))
                                            ' A pair is queued only if the market is not in play
                                            ' (or -IPX was not given), the stake is at least 0.01,
                                            ' and the odds lie between 1.01 and 1000.
                                            If ((Not (tb.marketInPlay) Or (tb.marketInPlay And InPlayAllowed))) And ((newStake >= CDec(0.01) And newOdd >= CDec(1.01) And newOdd <= CDec(1000))) Then
                                                betNo = betNo + 1
                                                betParams.resizeParams(betNo)
                                                betParams.trigSP(betNo) = False
                                                ' BACK and BACKSP are marked PENDING, with the SP
                                                ' flag set for BACKSP. BACKR is marked PENDINGR.
                                                If (cmd = "BACK" Or cmd = "BACKSP") Then
                                                    betParams.newRefs(betNo) = "PENDING"
                                                    If cmd = "BACKSP" Then betParams.trigSP(betNo) = True
                                                Else
                                                    betParams.newRefs(betNo) = "PENDINGR"
                                                End If
                                                betParams.Market(betNo) = tb.getBetsData(id, "MarketId")
                                                ' A row whose market differs from currentMarketId
                                                ' raises triggerError, but the bet stays queued.
                                                If betParams.Market(betNo) <> currentMarketId Then
                                                    triggerError = True
                                                End If

                                                betParams.subMarket(betNo) = tb.getBetsData(id, "SubMarket")
                                                betParams.selec(betNo) = tb.getBetsData(id, "SelectionId")
                                                betParams.lastBetType(betNo) = "B"
                                                betParams.selecName(betNo) = tb.getBetsData(id, "Selection")
                                                betParams.trigRowNr(betNo) = id
                                                betParams.betType(betNo) = "B"
                                                betParams.trigOdds(betNo) = getNearestOdds(getVal(splitBack(i)), 2, tb.asianMarket, My.Settings.excelTriggerRoundNearestOdds, tb.lineMarket, tb.lineMarketMinUnit, tb.lineMarketMaxUnit, tb.lineMarketInterval)
                                                betParams.trigStake(betNo) = splitLay(i)
                                                betParams.trigTickOffset(betNo) = banktomatch
                                                betParams.trigTickAsPerc(betNo) = percentagePossible
                                                betParams.trigFixedOffset(betNo) = bankToMatchOffset
                                                betParams.trigAutoLevelIfLosePerc(betNo) = probMaxLoseTicks
                                                betParams.trigAutoLevelIfWinPerc(betNo) = probMaxLoseTicksWin
                                                betParams.trigFillKill(betNo) = fillkills
                                                betParams.trigFillKillAPI(betNo) = fillkillAPI
                                                ' The API fill-or-kill is kept only when the stake
                                                ' reaches sessMinStake, no -F value was given, and
                                                ' the market is not historic.
                                                If (splitLay(i) < sessMinStake) Or fillkills <> 0 Or tb.historicMarket Then
                                                    betParams.trigFillKillAPI(betNo) = False
                                                End If
                                                betParams.trigAutoLevel(betNo) = autoLevel
                                                betParams.trigStopLossTicks(betNo) = SLticks
                                                betParams.trigStopLossOdds(betNo) = stoplossOddsVal
                                                betParams.trigStopLossSliding(betNo) = SLsliding
                                                betParams.trigStopLossLevel(betNo) = SLlevel
                                                betParams.trigStopLossChase(betNo) = SLchasing
                                                betParams.trigStopLossChaseDelay(betNo) = SLchaseDelay
                                                betParams.trigStopLossTicksAsPerc(betNo) = SLPercentage
                                                betParams.keepBet(betNo) = kb
                                                betParams.trigInPlayAllowed(betNo) = InPlayAllowed
                                                ' The description uses w0, so it shows the command
                                                ' with all its suffixes.
                                                betParams.trigBetDescription(betNo - 1) = "Excel trigger:" & w0 & ", Odds:" & betParams.trigOdds(betNo) & " Stake:" & betParams.trigStake(betNo) & " Tick offset:" & betParams.trigTickOffset(betNo) & " Fill or kill:" & betParams.trigFillKill(betNo)
                                                logD("Excel bet triggered:" & w0 & ", Odds:" & betParams.trigOdds(betNo) & ", Stake:" & betParams.trigStake(betNo) & ", Selection:" & betParams.selecName(betNo))
                                            Else
                                                ' An invalid pair clears the row status. Valid pairs
                                                ' before and after it are still queued.
                                                wCellsT1(r + 1, 1) = ""
                                            End If
                                        Next
                                    Else
                                        triggerError = True
                                        wCellsT1(r + 1, 1) = "ERROR_READING_ODDS_OR_STAKE"
                                    End If
                                End If
                                ' trigger has been processed
                            End If
                        ' Mirrors the back case. The differences are the second getNearestOdds
                        ' argument (1 instead of 2), lastBetType and betType "L", and the LAY
                        ' command names.
                        Case "LAY", "LAYR", "LAYSP"
                            If (InStr(ref0, "P") = 0 And InStr(ref0, "N") = 0) Then
                                ' lay trigger
                                If cancelSuccess Then
                                    Try
                                        splitBack = Split(wCellsT(r + 1, 2).ToString, "|")
                                        splitLay = Split(wCellsT(r + 1, 3).ToString, "|")
                                    Catch ex As Exception
                                        triggerError = True
                                        wCellsT1(r + 1, 1) = "ERROR_READING_ODDS_OR_STAKE"
                                    End Try
                                    If splitBack.Length = splitLay.Length Then
                                        If IsNothing(betParams) Then betParams = New ExcelBetParams
                                        For i = 0 To splitBack.Length - 1
                                            Dim newStake As Decimal = getVal(splitLay(i))
                                            Dim newOdd As Decimal = getVal(getNearestOdds(getVal(splitBack(i)), 1, tb.asianMarket, False, tb.lineMarket, tb.lineMarketMinUnit, tb.lineMarketMaxUnit, tb.lineMarketInterval))
                                            If ((Not (tb.marketInPlay) Or (tb.marketInPlay And InPlayAllowed))) And ((newStake >= CDec(0.01) And newOdd >= CDec(1.01) And newOdd <= CDec(1000))) Then
                                                betNo = betNo + 1
                                                betParams.resizeParams(betNo)
                                                betParams.trigSP(betNo) = False
                                                If cmd = "LAY" Or cmd = "LAYSP" Then
                                                    betParams.newRefs(betNo) = "PENDING"
                                                    If cmd = "LAYSP" Then betParams.trigSP(betNo) = True
                                                Else
                                                    betParams.newRefs(betNo) = "PENDINGR"
                                                End If
                                                betParams.Market(betNo) = tb.getBetsData(id, "MarketId")
                                                If betParams.Market(betNo) <> currentMarketId Then
                                                    triggerError = True
                                                End If

                                                betParams.subMarket(betNo) = tb.getBetsData(id, "SubMarket")
                                                betParams.selec(betNo) = tb.getBetsData(id, "SelectionId")
                                                betParams.lastBetType(betNo) = "L"
                                                betParams.selecName(betNo) = tb.getBetsData(id, "Selection")
                                                betParams.trigRowNr(betNo) = id
                                                betParams.betType(betNo) = "L"
                                                betParams.trigOdds(betNo) = getNearestOdds(getVal(splitBack(i)), 1, tb.asianMarket, My.Settings.excelTriggerRoundNearestOdds, tb.lineMarket, tb.lineMarketMinUnit, tb.lineMarketMaxUnit, tb.lineMarketInterval)
                                                betParams.trigStake(betNo) = splitLay(i)
                                                betParams.trigTickOffset(betNo) = banktomatch
                                                betParams.trigTickAsPerc(betNo) = percentagePossible
                                                betParams.trigFixedOffset(betNo) = bankToMatchOffset
                                                betParams.trigAutoLevelIfLosePerc(betNo) = probMaxLoseTicks
                                                betParams.trigAutoLevelIfWinPerc(betNo) = probMaxLoseTicksWin
                                                betParams.trigFillKill(betNo) = fillkills
                                                betParams.trigFillKillAPI(betNo) = fillkillAPI
                                                If (splitLay(i) < sessMinStake) Or fillkills <> 0 Or tb.historicMarket Then
                                                    betParams.trigFillKillAPI(betNo) = False
                                                End If
                                                betParams.trigAutoLevel(betNo) = autoLevel
                                                betParams.trigStopLossTicks(betNo) = SLticks
                                                betParams.trigStopLossOdds(betNo) = stoplossOddsVal
                                                betParams.trigStopLossSliding(betNo) = SLsliding
                                                betParams.trigStopLossLevel(betNo) = SLlevel
                                                betParams.trigStopLossChase(betNo) = SLchasing
                                                betParams.trigStopLossChaseDelay(betNo) = SLchaseDelay
                                                betParams.trigStopLossTicksAsPerc(betNo) = SLPercentage
                                                betParams.keepBet(betNo) = kb
                                                betParams.trigInPlayAllowed(betNo) = InPlayAllowed
                                                betParams.trigBetDescription(betNo - 1) = "Excel trigger:" & w0 & ", Odds:" & betParams.trigOdds(betNo) & " Stake:" & betParams.trigStake(betNo) & " Tick offset:" & betParams.trigTickOffset(betNo) & " Fill or kill:" & betParams.trigFillKill(betNo)
                                                logD("Excel bet triggered:" & w0 & ", Odds:" & betParams.trigOdds(betNo) & ", Stake:" & betParams.trigStake(betNo) & ", Selection:" & betParams.selecName(betNo))
                                            Else
                                                wCellsT1(r + 1, 1) = ""
                                            End If
                                        Next
                                    Else
                                        triggerError = True
                                        wCellsT1(r + 1, 1) = "ERROR_READING_ODDS_OR_STAKE"
                                    End If
                                End If
                                ' trigger has been processed
                            End If

                        Case "UPDATE", "UPDATESTAKE"
                            ' UPDATE is always queued. UPDATESTAKE needs a status containing
                            ' neither N nor P.
                            If (cmd = "UPDATE" Or (cmd = "UPDATESTAKE" And InStr(ref0, "N") = 0 And InStr(ref0, "P") = 0)) Then
                                ' update trigger
                                If IsNothing(updateBetParams) Then updateBetParams = New ExcelUpdateBetParams
                                updateBetNo = updateBetNo + 1
                                updateBetParams.resizeParams(updateBetNo)

                                ' P is stripped from the reference, so "123P" is sent as "123".
                                updateBetParams.upd_ref(updateBetNo) = Replace(ref0, "P", "")
                                ' The new price always uses second argument 1 with the rounding
                                ' setting off, and the new size is the raw stake cell.
                                updateBetParams.upd_newPrice(updateBetNo) = getNearestOdds(getVal(wCellsT(r + 1, 2)), 1, tb.asianMarket, False, tb.lineMarket, tb.lineMarketMinUnit, tb.lineMarketMaxUnit, tb.lineMarketInterval)
                                updateBetParams.upd_newSize(updateBetNo) = wCellsT(r + 1, 3)
                                updateBetParams.upd_selec(updateBetNo) = tb.getBetsData(id, "SelectionId")
                                updateBetParams.upd_selecName(updateBetNo) = tb.getBetsData(id, "Selection")
                                ' The flag tells the consumer whether the stake rather than the
                                ' price is being changed.
                                updateBetParams.upd_stakeFlag(updateBetNo) = (cmd = "UPDATESTAKE")
                            End If

                        Case "CANCEL"
                            ' cancel trigger
                            If ref0 <> "" And Mid(ref0, 1, 7) <> "PENDING" And Mid(ref0, 1, 5) <> "ERROR" Then
                                Dim canceledSuccess As Boolean
                                If Not cancelAll And Not cancelAllMarket And Not cancelAllLay And Not cancelAllBack Then
                                    ' The bet is found by stripping P and N and adding "U", so
                                    ' "123P" looks up "123U".
                                    Dim posSpace As Boolean = (InStr(ref0, "P") <> 0)
                                    Dim cancelTo As String = Replace(Replace(ref0, "P", ""), "N", "") & "U"
                                    Dim theBet As MUBet
                                    If betsData.ContainsKey(cancelTo) Then
                                        theBet = betsData(cancelTo)
                                    Else
                                        theBet = Nothing
                                    End If
                                    If Not IsNothing(theBet) Then
                                        logDiagnostic(tb, "Excel cancel triggered: " & w0 & ", Ref:" & ref0, Nothing)
                                        ' Cancels with the size recorded for the bet. If no bet is
                                        ' found, the cancel counts as failed and the row is left
                                        ' unchanged.
                                        canceledSuccess = cancelBetByRef(Replace(Replace(ref0, "P", ""), "N", ""), theBet.size, Not cancelKillBet)
                                        If tb.excelUpdateBalanceOnTrigger Then
                                            updateBalanceCells()
                                        End If
                                    Else
                                        canceledSuccess = False
                                    End If
                                    ' trigger has been processed
                                    If canceledSuccess = True Then
                                        ' On success, a reference without P clears the status and
                                        ' time. A reference ending in P keeps the reference
                                        ' without its P, e.g. "123P" becomes "123". A P elsewhere
                                        ' in the reference leaves the status unchanged.
                                        If posSpace = False Then
                                            wCellsT1(r + 1, 1) = ""
                                            wCellsT1(r + 1, 2) = ""
                                        Else
                                            If Mid(ref0, Len(ref0), 1) = "P" Then
                                                wCellsT1(r + 1, 1) = Replace(ref0, "P", "")
                                            End If
                                        End If
                                    End If
                                Else
                                    ' The market-wide cancel ignores the row's selection.
                                    If cancelAllMarket Then
                                        logDiagnostic(tb, "Excel cancel all market bets triggered: " & w0, Nothing)
                                        canceledSuccess = cancelAllMarketBets(Not cancelKillBet)
                                        If tb.excelUpdateBalanceOnTrigger Then
                                            updateBalanceCells()
                                        End If
                                    Else
                                        ' The strategy is "" for all bets, "B" for backs, "L" for
                                        ' lays and "EXIP". EXIP is assigned last, so it overrides
                                        ' the empty value that cancelAll gives.
                                        Dim strategy As String = ""
                                        If cancelAll Then strategy = ""
                                        If cancelAllBack Then strategy = "B"
                                        If cancelAllLay Then strategy = "L"
                                        If cancelAllExIP Then strategy = "EXIP"

                                        logDiagnostic(tb, "Excel cancel bets for selection triggered: " & w0 & ", Selection:" & tb.getBetsData(id, "Selection"), Nothing)
                                        canceledSuccess = cancelBetBySelection(tb.getBetsData(id, "Selection"), strategy, Not cancelKillBet)
                                        If tb.excelUpdateBalanceOnTrigger Then
                                            updateBalanceCells()
                                        End If
                                    End If
                                    ' trigger has been processed
                                    If canceledSuccess Then
                                        wCellsT1(r + 1, 1) = ""
                                        wCellsT1(r + 1, 2) = ""
                                    End If
                                End If
                            End If

                        Case "LAYFIELD"
                            Dim retMsg As String
                            ' Lays the field at the rounded odds from column 2 with the stake cell
                            ' and keep-bet code. "OK" shows VARIOUS; any other reply is written to
                            ' the status as it is.
                            retMsg = tb.layField(getNearestOdds(getVal(wCellsT(r + 1, 2)), 1, tb.asianMarket, False, tb.lineMarket, tb.lineMarketMinUnit, tb.lineMarketMaxUnit, tb.lineMarketInterval), wCellsT(r + 1, 3), kb)
                            If retMsg = "OK" Then
                                wCellsT1(r + 1, 1) = "VARIOUS"
                            Else
                                wCellsT1(r + 1, 1) = retMsg
                            End If

                        Case "CLOSE", "CLOSEC"
                            ' close trigger
                            If ref0 <> "" And Mid(ref0, 1, 7) <> "PENDING" And ref0 <> "CLOSING" And ref0 <> "CLOSED" And Mid(ref0, 1, 5) <> "ERROR" Then
                                wCellsT1(r + 1, 1) = "CLOSING"
                                wCellsT1(r + 1, 2) = ""

                                ' also cancel the selection's bets if "CLOSEC" specified
                                If cmd = "CLOSEC" Then
                                    ' CLOSEC cancels the selection's bets with True as the last
                                    ' argument, and the result is not checked.
                                    cancelBetBySelection(tb.getBetsData(id, "Selection"), "", True)
                                End If

                                logDiagnostic(tb, "FillOrUpdate created for Excel CLOSE trigger", Nothing)
                                ' The close is registered in closingIdxs under the row id as a
                                ' FillOrUpdate built from this selection and market.
                                Dim fillOrUpdate1 As New FillOrUpdate(0, tb.getBetsData(id, "SelectionId"), tb.getBetsData(id, "Selection"), CInt(Val(tb.currentMarketId)), tb.getBetsData(id, "SubMarket"), 1000, tb.ausMarket, 0, "", 0, Nothing, tb)
                                closingIdxs.Add(id.ToString, fillOrUpdate1)

                            End If

                        Case "CASHOUT"
                            ' The result statuses written below are excluded here, so the trigger
                            ' does not fire again while one of them is shown.
                            If ref0 <> "" And Mid(ref0, 1, 7) <> "PENDING" And ref0 <> "AUTO-CASHOUT-SET" And ref0 <> "AUTO-CASHOUT-CANCELLED" And ref0 <> "AUTO-CASHOUT-FAILED" Then
                                Dim autoCashoutNewLevel As Decimal = 0
                                ' Acts only when a numeric level was given and cashout is
                                ' available; otherwise the status is left as it is.
                                If IsNumeric(cashoutSport) And tb.cashoutAvailable Then
                                    autoCashoutNewLevel = getVal(cashoutSport)
                                    Dim cashoutResult As String
                                    Dim cashoutFlag As Boolean
                                    ' A positive level sets auto-cashout. An unchanged level
                                    ' counts as success without an API call. A new level is sent
                                    ' only when highestProfit is at least 0.02 and above the
                                    ' level: with level 5 and highestProfit 8 it is sent, but with
                                    ' highestProfit 3 the row shows AUTO-CASHOUT-FAILED.
                                    If autoCashoutNewLevel > 0 Then
                                        ' cashout set, if the level has changed set it at the new level
                                        If tb.autoCashoutLevel <> autoCashoutNewLevel Then
                                            If tb.highestProfit >= CDec(0.02) And autoCashoutNewLevel < tb.highestProfit Then
                                                ' The market id is passed as "1." followed by
                                                ' currentMarketId, and .Result blocks until the API
                                                ' replies.
                                                cashoutFlag = tb.bf.exchApi.setCashOut(String.Format("1.{0}", tb.currentMarketId), autoCashoutNewLevel).Result
                                            Else
                                                cashoutFlag = False
                                            End If

                                        Else
                                            cashoutFlag = True
                                        End If
                                        cashoutResult = "AUTO-CASHOUT-SET"
                                    Else
                                        ' A zero or negative level cancels auto-cashout. The API
                                        ' is called only when the stored level differs from it.
                                        Dim bfSuccess As Boolean
                                        If tb.autoCashoutLevel <> autoCashoutNewLevel Then
                                            bfSuccess = tb.bf.exchApi.cancelCashOut(String.Format("1.{0}", tb.currentMarketId)).Result
                                        Else
                                            bfSuccess = True
                                        End If
                                        cashoutResult = "AUTO-CASHOUT-CANCELLED"
                                        cashoutFlag = bfSuccess
                                    End If
                                    ' tb.autoCashoutLevel changes only on success, so a failure
                                    ' keeps the previous level for the next comparison.
                                    If cashoutFlag = False Then
                                        cashoutResult = "AUTO-CASHOUT-FAILED"
                                    Else
                                        tb.autoCashoutLevel = autoCashoutNewLevel
                                    End If
                                    wCellsT1(r + 1, 1) = cashoutResult
                                End If
                            End If

                    End Select
                    ' Every status starting with PENDING, including PENDINGR and PENDING_ref, gets
                    ' a trigger time. Historic replays use the tick time instead of the clock.
                    If Mid(Str1(wCellsT1(r + 1, 1)), 1, 7) = "PENDING" Then
                        ' add trigger time
                        If Not tb.historicMarket Then
                            wCellsT1(r + 1, 2) = Format(Now(), "HH:mm:ss")
                        Else
                            wCellsT1(r + 1, 2) = Format(tb.historicTickTime, "HH:mm:ss")
                        End If
                    End If
                End If
                Try
                    ' Reached only for the exact command CLEAR, because the parsing block never
                    ' ran and cmd still equals w0.
                    If cmd = "CLEAR" Then
                        ' The reference is logged with the offset matched flag only when that
                        ' option is on and the status is not empty.
                        If Str1(wCellsT1(r + 1, 1)) <> "" And tb.includeOffsetMatchedFlagInExcel Then
                            logDiagnostic(tb, "Excel clearing bet ref:" & Str1(wCellsT1(r + 1, 1)) & ", offset matched flag:" & offsetMatchedFlag, Nothing)
                        End If
                        wCellsT1(r + 1, 1) = ""
                        wCellsT1(r + 1, 2) = ""
                        ' With clearTriggerClearsOdds on, columns 3 and 4 of the status cells are
                        ' also reset to 0.
                        If tb.clearTriggerClearsOdds Then
                            wCellsT1(r + 1, 3) = 0
                            wCellsT1(r + 1, 4) = 0
                        End If
                    End If
                Catch ex As Exception
                    logDiagnostic(tb, ex.ToString, Nothing)
                End Try
            End If
        Catch ex As Exception
            ' Any failure, such as an unreadable cell or a CInt overflow while parsing, is logged.
            ' Processing of the row stops there, and whatever status was already written is kept.
            logDiagnostic(tb, ex.ToString, Nothing)

        End Try
    End Sub
End Class
