Imports IRemoteLib

Partial Public Class RemoteLibRemoting

    ''' <summary>
    ''' Background half of getAllTradedVolume: fetches the traded volumes of the market and hands
    ''' them, with the request's result code, to every getAllTradedVolumeComplete listener.
    ''' </summary>
    Private Sub getAllTradedVolumeThread(ByVal thP As getAllTradedVolumeParams)
        Try
            Dim result As String = ""
            exchAPI.getPrices(thP.marketId, False, False, True, Nothing, 30000, result, 3, True, thP.historicMarket, Nothing)

            SyncLock callBackSync
                For Each listener In listeners(getAllTradedVolumeCompleteCallBack_)
                    Try
                        listener.Invoke(exchAPI.tradedVolumeString, result)
                        removeCallBackError("getAllTradedVolumeComplete")
                    Catch ex As Exception
                        logCallBackError("getAllTradedVolumeComplete", ex.ToString)
                    End Try
                Next
            End SyncLock
        Catch ex As Exception
            logDiagnostic(Nothing, ex.ToString, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Background half of getMarketDepth: the depth is read the way the waiting call reads it
    ''' (from the price stream when prices are streamed, else by a fresh request) and handed, with
    ''' the result code, to every getMarketDepthComplete listener.
    ''' </summary>
    Private Sub getMarketDepthThread(ByVal thP As getMarketDepthParams)
        Try
            Dim result As String = "", depth As String

            If My.Settings.streamPrices Then
                depth = exchAPI.bfStream.getMarketDepthString(thP.marketId)
                result = "OK"
            Else
                exchAPI.getPrices(thP.marketId, False, True, False, Nothing, 30000, result, 3, False, thP.historicMarket, Nothing)
                depth = exchAPI.marketDepthString
            End If

            SyncLock callBackSync
                For Each listener In listeners(getMarketDepthCompleteCallBack_)
                    Try
                        listener.Invoke(depth, result)
                        removeCallBackError("getMarketDepthComplete")
                    Catch ex As Exception
                        logCallBackError("getMarketDepthComplete", ex.ToString)
                    End Try
                Next
            End SyncLock
        Catch ex As Exception
            logDiagnostic(Nothing, ex.ToString, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Tells the betPlaced listener at callBackIndex the result of one bet. Runs on its own thread
    ''' without callBackSync, so a slow client holds up no other notification.
    ''' </summary>
    Private Sub betPlacedCallBackThread(ByVal res As betCallBackStruc)
        Try
            betPlacedCallBack_(res.callBackIndex).Invoke(res.betId, res.selecId, res.avgPriceMatched, res.sizeMatched, res.resultCode, res.token, res.tabIndex)
            removeCallBackError("betPlaced")
        Catch ex As Exception
            logCallBackError("betPlaced", ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Hands a tab's newly decoded prices to the automation servers: the tab's prices text here and
    ''' on the pipe server (per selection 28 "~" fields, each selection closed by "|": name, the
    ''' third to best back odds and amounts, the best to third lay odds and amounts, liability,
    ''' reduction factor, last and total matched, average price, in play, suspended, closed,
    ''' non-runner, withdrawal time, market id, winners, in-play delay, selection id and starting
    ''' price), then the pricesUpdated listeners and the pipe clients' event.
    ''' </summary>
    Public Sub publishPrices(ByVal tb As betfairTabPage)
        Try
            Dim decomp As DecompressedMarketPrices = tb.marketPricesDecomp
            Dim tabIndex As Integer = MainForm.TabControl1.TabPages.IndexOf(tb)
            If IsNothing(decomp) OrElse tabIndex < 0 Then Exit Sub
            Dim text As New System.Text.StringBuilder
            For Each sp As SelectionPrices In (From p As SelectionPrices In decomp.runnerTable.Values Order By p.sortPriority)
                Dim nonRunner As Boolean = decomp.nonRunnerTable.ContainsKey(CStr(sp.selectionId))
                Dim withdrawn As String = ""
                If nonRunner Then withdrawn = CType(decomp.nonRunnerTable(CStr(sp.selectionId)), nonRunnerStruc).withdrawalTime
                text.Append(String.Join("~", tb.runnerName(sp.selectionId), level(sp.backOdds, 2), level(sp.backAmounts, 2), level(sp.backOdds, 1), level(sp.backAmounts, 1),
                                        level(sp.backOdds, 0), level(sp.backAmounts, 0), level(sp.layOdds, 0), level(sp.layAmounts, 0), level(sp.layOdds, 1), level(sp.layAmounts, 1),
                                        level(sp.layOdds, 2), level(sp.layAmounts, 2), runnerLiability(tb, sp.selectionId), sp.reductionFactor, sp.lastPriceMatched, sp.totalMatched, 0,
                                        decomp.marketInPlay, decomp.marketSuspended, decomp.marketClosed, If(nonRunner, "1", "0"), withdrawn, tb.currentMarketId,
                                        decomp.numberOfWinners, Val(decomp.inPlayDelay), sp.selectionId, If(sp.actualSP <> 0, sp.actualSP, sp.projectedSP))).Append("|")
            Next
            prices(tabIndex) = text.ToString
            If Not IsNothing(MainForm.apiServer) Then MainForm.apiServer.prices(tabIndex) = text.ToString
            invokePricesUpdated(tabIndex)
            APIRemoteLib.raiseComEvent(objectToJson(New Dictionary(Of String, Object) From {
                {"eventName", "pricesUpdated"}, {"prices", text.ToString}, {"marketId", tb.currentMarketId}, {"marketName", tb.currentMarket},
                {"port", My.Settings.comPort}, {"tabIndex", tabIndex}}))
        Catch ex As Exception
            logDiagnostic(tb, "publishPrices:" & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Hands a tab's newly read bets (the matched and unmatched parts of each bet) to the
    ''' automation servers: each part as 25 "~" fields (selection name, ref, "", side, the part's
    ''' size and price, M or U, selection id, handicap, market id, category, profit, result,
    ''' liability, placed, matched and cancelled dates, the bet's price and size, persistence,
    ''' token, fill-or-kill delay, tab index, size cancelled, cancelled date); the tab's bets text
    ''' closes each part with "|". Then the betsUpdated listeners and the pipe clients' event.
    ''' </summary>
    Public Sub publishBets(ByVal tb As betfairTabPage, ByVal bets As List(Of MUBet))
        Try
            Dim tabIndex As Integer = MainForm.TabControl1.TabPages.IndexOf(tb)
            If tabIndex < 0 Then Exit Sub
            Dim layers As New List(Of String)
            For Each b As MUBet In bets
                If b.betStatus <> BetStatusEnum.M And b.betStatus <> BetStatusEnum.U Then Continue For
                Dim betSize As Double = (From p In bets Where p.betId = b.betId And (p.betStatus = BetStatusEnum.M Or p.betStatus = BetStatusEnum.U) Select p.size).Sum
                Dim betPrice As Double = If(b.requestedPrice <> 0, b.requestedPrice, b.price)
                layers.Add(String.Join("~", If(b.selectionName, tb.runnerName(b.selectionId)), b.betId, "", b.betType.ToString, b.size, b.price, b.betStatus.ToString,
                                       b.selectionId, b.handicap, tb.currentMarketId, b.betCategoryType.ToString, b.profit, "", If(b.bspLiability, 0),
                                       dateText(b.placedDate), dateText(b.matchedDate), dateText(b.cancelledDate), betPrice, betSize, b.betPersistenceType.ToString,
                                       b.token, b.fillKillDelay, tabIndex, 0, ""))
            Next
            Dim text As String = String.Concat(From l In layers Select l & "|")
            Me.bets(tabIndex) = text
            If Not IsNothing(MainForm.apiServer) Then MainForm.apiServer.bets(tabIndex) = text
            invokeBetsUpdated(layers.ToArray, tabIndex, CInt(Val(tb.currentMarketId)), tb.currentMarket, My.Settings.comPort)
            APIRemoteLib.raiseComEvent(objectToJson(New Dictionary(Of String, Object) From {
                {"eventName", "betsUpdated"}, {"bets", layers}, {"marketId", CInt(Val(tb.currentMarketId))}, {"marketName", tb.currentMarket},
                {"port", My.Settings.comPort}, {"tabIndex", tabIndex}}))
        Catch ex As Exception
            logDiagnostic(tb, "publishBets:" & ex.ToString)
        End Try
    End Sub

    Private Shared Function level(ByVal values As ArrayList, ByVal i As Integer) As Decimal
        If i < values.Count Then Return CDec(values(i))
        Return 0
    End Function

    Private Shared Function dateText(ByVal d As Date) As String
        If d = Date.MinValue Then Return ""
        Return d.ToString("s")
    End Function

    ''' <summary>
    ''' The Liability column of the selection's row in the tab's grid; 0 without one, or while the
    ''' grid changes.
    ''' </summary>
    Private Shared Function runnerLiability(ByVal tb As betfairTabPage, ByVal selecId As Integer) As Decimal
        Try
            For Each row As DataRow In tb.BetsData.Rows
                If row("SelectionId").ToString = CStr(selecId) Then Return getVal(row("Liability").ToString)
            Next
        Catch ex As Exception
            ' The grid is being rebuilt on the UI thread.
        End Try
        Return 0
    End Function

    ''' <summary>
    ''' Runs the Excel triggers of every tab linked to the given workbook and worksheet (triggers
    ''' only: prices are not written).
    ''' </summary>
    Private Sub processExcelTriggersCOM(ByVal workbookName As String, ByVal worksheetName As String)
        For Each page As TabPage In MainForm.TabControl1.TabPages
            If TypeOf page Is betfairTabPage Then
                Dim tP As betfairTabPage = page
                If Not IsNothing(tP.xl) AndAlso tP.excelWorkBook = workbookName AndAlso tP.excelSheet = worksheetName Then
                    tP.xl.requestRefresh(True)
                End If
            End If
        Next
    End Sub

End Class
