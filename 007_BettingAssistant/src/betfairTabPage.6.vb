' Drives this tab page's periodic refresh and also holds its teardown, odds-ladder tick arithmetic
' and lay-to-back bet building. Each refresh tick picks one path: a prices poll through
' requestRefresh, Excel triggers only, or nothing. It also throttles bets requests separately. For
' historic markets the tick sets pricesUpdateComplete on the paths that issue no prices request,
' so a waiting replay can continue. Lay-to-back takes one BetsData row, sizes lay stakes on every
' other selection, and either sends them through multiBet or loads them into betsManagerPanel. The
' multiBet callback then fills lastLayToBackBetIds.
Imports System.Threading
Imports Betting_Assistant.tennisScoresRefresher

Partial Public Class betfairTabPage
    Inherits TabPage

#Region "variable definitions"





#End Region

    ''' <summary>
    ''' Body of a refresh tick, called from refreshTimer_Tick. On historic markets it first runs
    ''' processSelectMarketTimerTick and, when historicMarketClearTV is set, clears chart data and
    ''' bet lists. That flag is reset only once refreshPricesObj exists, so the clear repeats on
    ''' each tick until then.
    ''' </summary>
    Public Sub processRefreshTimerTick()

        If historicMarket Then

            processSelectMarketTimerTick()

            If historicMarketClearTV Then
                clearChartData()
                RaiseEvent priceHistoryCleared()
                If Not IsNothing(refreshPricesObj) Then
                    historicMarketClearTV = False
                    refreshPricesObj.exchAPI.clearRecentTradedVolumes()
                End If
                If Not IsNothing(refreshBetsObj) Then
                    refreshBetsObj.cancelledBets.Clear()
                    refreshBetsObj.matchedBets.Clear()
                End If
            End If

        End If

        If Not IsNothing(refreshBetsObj) Then
            ' The age in seconds since refreshBetsObj last updated is logged so stalled bets
            ' refreshes show up in the refresh log.
            refreshLogAdd("Refresh timer tick. Market" & currentMarket & ". Timeout:" & My.Settings.betsTimeout & ". Bets last updated " & DateDiff(DateInterval.Second, refreshBetsObj.lastUpdateTime, Now).ToString & " seconds ago")
        End If

        If verboseDiagnostic Then logDiagnostic(Me, "Refresh timer tick" & currentMarketId)

        ' While the market is changing, no refresh is requested, but grid cells are repainted. On
        ' historic markets both completion events are set so a replay waiting on them is not left
        ' blocked.
        If marketChanging = True Then
            If verboseDiagnostic Then logDiagnostic(Me, "Refresh aborted due to market changing flag still set." & currentMarketId)
            If Not IsNothing(gridInterface) Then
                gridInterface.refreshCells()
            End If
            If historicMarket Then
                pricesUpdateComplete.Set()
                If Not IsNothing(xl) Then
                    xl.excelUpdateComplete.Set()

                End If
            End If
            Exit Sub
        End If

        ' Set only when requestRefresh is issued. The final step uses it to set
        ' pricesUpdateComplete on historic markets when no prices request went out.
        Dim pricesData As Boolean = False

        ' Both catch blocks only log when verboseDiagnostic is on, so any error in the tick is
        ' swallowed and the timer keeps ticking.
        Try

            Try

                lastRefreshTick = Now()

                ' A nonzero refreshAdjusting is a pending interval in milliseconds. It is applied
                ' once by restarting the timer and then cleared, and that tick does no refresh.
                ' For example, refreshAdjusting = 500 makes the next tick fire 500 ms later.
                If refreshAdjusting <> 0 Then
                    If verboseDiagnostic Then logDiagnostic(Me, currentMarket & " Refresh adjusted")
                    refreshTimer.Stop()
                    refreshTimer.Interval = refreshAdjusting
                    refreshAdjusting = 0
                    refreshTimer.Start()
                    If historicMarket Then
                        pricesUpdateComplete.Set()
                        If Not IsNothing(xl) Then
                            xl.excelUpdateComplete.Set()

                        End If
                    End If
                    Exit Sub
                End If

                ' closedMarketRefreshed blocks refreshes. It is cleared here once marketClosed is
                ' false again, so a reopened market resumes normal refreshing.
                If closedMarketRefreshed And Not marketClosed Then
                    'if a closed market has been refreshed but the market is not closed now - must have reopened a closed race so reset refresh flag
                    closedMarketRefreshed = False
                End If

                ' Refreshes run when auto refresh is ticked or the market is historic, and only
                ' while no closed-market refresh has been recorded.
                If (autoRefreshTickBox.Checked Or historicMarket) And Not closedMarketRefreshed Then


                    'refresh if auto refresh tick box checked and not a refresh for inactive does not fix the problem of error on loading if timer ticks before page is loaded and graphic objects are available. odd way of fixing that - if error, catch it and drop through to update excel after setting refresh flag to false so refresh timer ticks again immediately.

                    If currentMarketId <> "" Then

                        ' A marketPricesDecomp with a blank marketId means no prices have been
                        ' decoded for this market yet. That forces a prices poll even when
                        ' streaming is on.
                        Dim requestedPrices As Boolean = False

                        If Not IsNothing(refreshPricesObj) AndAlso Not IsNothing(marketPricesDecomp) Then
                            If marketPricesDecomp.marketId = "" Then requestedPrices = True
                        End If

                        If verboseDiagnostic Then logDiagnostic(Me, "tab page requestRefresh():" & currentMarketId)

                        ' The Excel sheet last refreshed a different market id, so prices must be
                        ' polled to bring it onto the current market.
                        Dim excelMismatch As Boolean = False

                        If excelSheet <> "" AndAlso Not IsNothing(xl) Then
                            If xl.lastRefreshedMarketId <> currentMarketId Then excelMismatch = True
                        End If


                        'Action for refresh of prices appears over complicated with nested IFs but presumably it is to ensure auto-refresh works in all circumstances even if booleans not correctly set or reset -  retained same logic but added possibility test data not present in datahash for full price streaming 
                        '        this may only apply if we have a delayed timer for streaming prices. If price streaming data is not available, what to do?
                        If fullStreamingEnabled = False Or My.Settings.streamPrices = False Or marketSuspended = True Or requestedPrices Or excelMismatch = True Or historicMarket = True Then
                            ' Prices are polled unless full streaming and streamPrices are both on
                            ' and nothing forces a poll. The forcing cases are a suspension,
                            ' missing decoded prices, an Excel mismatch and a historic market.
                            refreshLogAdd("Request prices refresh")
                            requestRefresh()
                            pricesData = True
                        Else
                            'just update excel if required
                            If fullStreamingEnabled = True And My.Settings.streamPrices = True And excelProcessFullStreamTriggers = True Then
                                ' Under full price streaming, only the Excel triggers are driven
                                ' here, throttled to one request per timer interval.
                                processExcelTriggersOnly() 'no need to process if all data from _IN columns has been processed only to double post prices.
                            End If
                        End If


                        'Bets request is throttled separately and will return old results until allowed if it cannot make a request because the throttle limit has been exceeded. (orders stream will be tried first if streaming orders enabled)

                        'action for refresh of bets is it should be every time if active, otherwise no more often than 10 seconds apart

                        If refreshBetsActive = True Then 'one a closed market has been refreshed this flag will not be set until the market is back open.
                            'request bets every time if active
                            lastBetsRefresh = Now()
                            ' When refreshBetsActive is set, bets are requested on every tick. The
                            ' else branch limits inactive pages to one request per 10 seconds,
                            ' plus one first request.
                            refreshLogAdd("Request bets refresh")
                            If verboseDiagnostic Then logDiagnostic(Me, "Request bets refresh")
                            ' The request is skipped while streamOrders is on and the order stream
                            ' is connected. The Or 1 = 0 term is always False.
                            If My.Settings.streamOrders = False Or orderStreamConnected = False Or 1 = 0 Then
                                requestBetsRefresh()
                            End If
                        Else
                            'you may also want to trigger refreshing of inactive bets - maybe too much to request every 10 seconds if long time period?
                            If lastBetsRefresh.Year <> 1 Then
                                'refresh bets no more often than every 10 seconds
                                If DateDiff(DateInterval.Second, lastBetsRefresh, Now) >= 10 Then
                                    ' DateDiff counts whole seconds. With lastBetsRefresh at
                                    ' 12:00:00, a tick at 12:00:09 gives 9 and is skipped, and a
                                    ' tick at 12:00:10 gives 10 and requests.
                                    lastBetsRefresh = Now()
                                    refreshLogAdd("Request bets refresh")

                                    If verboseDiagnostic Then logDiagnostic(Me, "Request bets refresh")
                                    If My.Settings.streamOrders = False Or orderStreamConnected = False Or 1 = 0 Then
                                        requestBetsRefresh()
                                    End If
                                End If
                            Else
                                'only want to request once if this flag is set and not refreshBetsActive.
                                lastBetsRefresh = Now()
                                ' lastBetsRefresh still has the default Date (year 1), so no bets
                                ' request has been made yet. One is made now, and the timestamp
                                ' moves later ticks onto the 10-second branch.
                                refreshLogAdd("Request bets refresh")

                                If verboseDiagnostic Then logDiagnostic(Me, "Request bets refresh")
                                If My.Settings.streamOrders = False Or orderStreamConnected = False Or 1 = 0 Then
                                    requestBetsRefresh()
                                End If

                            End If
                        End If

                    Else
                        ' With no market id, only Excel is updated, so the sheet still refreshes
                        ' while nothing is loaded.
                        excelUpdate()
                        If verboseDiagnostic Then logDiagnostic(Me, "Refresh aborted because currentMarketId Is blank.")
                    End If


                    ' Cleared on every open-market tick, so the next closed-market episode updates
                    ' the request display once more.
                    closedMarketRequestUpdated = False
                ElseIf (autoRefreshTickBox.Checked Or historicMarket) And closedMarketRefreshed And (fullStreamingEnabled = False Or My.Settings.streamPrices = False Or marketSuspended = True Or marketClosed = True) Then
                    ' A closed market that was already refreshed gets no request while its prices
                    ' are not streamed. For interface type 0 only Excel is updated.
                    refreshLogAdd("Market Not refreshed because market Is closed")
                    If verboseDiagnostic Then logDiagnostic(Me, "Market Not refreshed because market Is closed. Market id" & currentMarketId)
                    If betfairInterfaceType = 0 Then excelUpdate()
                    If closedMarketRequestUpdated = False Then
                        ' The flag makes the request display update once per closed period rather
                        ' than on every tick.
                        closedMarketRequestUpdated = True
                        MainForm.updateRequestDisplay(0, reqCounter.lastSecExcessCount)
                    End If
                End If

            Catch ex As Exception
                If verboseDiagnostic Then logDiagnostic(Me, "refreshTimer error" & vbCrLf & ex.ToString)
            End Try
        Catch ex As Exception
            If verboseDiagnostic Then logDiagnostic(Me, "refreshTimer error" & vbCrLf & ex.ToString)
        End Try

        ' Historic markets whose tick issued no prices request still set pricesUpdateComplete
        ' here.
        If pricesData = False And historicMarket = True Then
            pricesUpdateComplete.Set()
        End If

    End Sub

    ''' <summary>
    ''' Throttles xl.requestRefresh(True) to at most one call per refreshTimer.Interval. A zero
    ''' excelStartUpdateTime means no earlier call, so elapsed time is set to the interval and the
    ''' first call goes through at once. With a 1000 ms interval and the last call 400 ms ago,
    ''' nothing is sent.
    ''' </summary>
    Private Sub processExcelTriggersOnly()

        ' There is nothing to trigger without a sheet name and an Excel link.
        If excelSheet = "" Or IsNothing(xl) Then Exit Sub

        Dim elapsedSinceLast As Integer

        If excelStartUpdateTime.Ticks <> 0 Then
            elapsedSinceLast = (Now - excelStartUpdateTime).TotalMilliseconds

        Else
            elapsedSinceLast = refreshTimer.Interval
        End If


        If elapsedSinceLast >= refreshTimer.Interval Then
            ' The start time is stamped before the request, so the next interval is measured from
            ' when the request began.
            excelStartUpdateTime = Now()


            xl.requestRefresh(True)

        End If

    End Sub

    ''' <summary>
    ''' When a market node is loaded and the market is historic, the timer tick does nothing. With
    ''' no node loaded, every tick is processed.
    ''' </summary>
    Private Sub refreshTimer_Tick(sender As Object, e As EventArgs) Handles refreshTimer.Tick

        If Not IsNothing(currentMarketNode) Then
            If historicMarket = False Then
                processRefreshTimerTick()
            End If
        Else
            processRefreshTimerTick()
        End If

    End Sub

    ''' <summary>
    ''' ReDim to (0) leaves one-element price history arrays rather than Nothing. Any error is
    ''' ignored.
    ''' </summary>
    Private Sub clearChartData()
        Try


            ReDim priceHistory(0)
            ReDim priceHistory1(0)

        Catch ex As Exception

        End Try
    End Sub

    Private Sub quickPickItemsDeleted()
        MainForm.quickPickItemsDeleted()
    End Sub

    ''' <summary>
    ''' Tears the page down. It unhooks events from shared stream, scores, race-details and cash-out
    ''' sources, releases Excel and disposes controls and timers. Everything sits in one Try, so an
    ''' exception stops the remaining steps silently.
    ''' </summary>
    Private Sub stopAll()
        Try
            clearCouponPages()
            RedirectMessageFilter.RemoveMessageFilter()
            If Not IsNothing(autoCloseTimer) Then autoCloseTimer.Dispose()
            closeAllToolTip.Dispose()

            RemoveHandler throttleLimitChanged, AddressOf throttleChanged

            RemoveHandler pricesPanelTableLayoutPanel.gridAddedOrRemoved, AddressOf gridAddedOrRemoved
            RemoveHandler quickPickList.contentChanged, AddressOf quickPickListContentChanged

            ' Select Case 1 always takes the first case.
            Select Case 1
                Case 1
                    ' These handlers sit on shared sources. Removing them stops order, price,
                    ' score, race and cash-out updates from calling into this page after teardown.
                    RemoveHandler BetfairOrderStream.ordersUpdated, AddressOf requestBetsRefresh
                    RemoveHandler PricesStream.pricesUpdated, AddressOf pricesStreamUpdated
                    RemoveHandler tennisScoresRefresher.scoresUpdated, AddressOf tennisScoresUpdated
                    RemoveHandler refreshRaceDetailsObj.raceDetailsUpdated, AddressOf raceDetailsUpdated
                    RemoveHandler quickPickList.itemsDeleted, AddressOf quickPickItemsDeleted

                    RemoveHandler CashoutMonitor.cashoutStatusChanged, AddressOf cashOutStatusChanged
                    ' Unsubscribes under the current currentMarketId, so it has to run while that
                    ' id still names the watched market.
                    CashoutMonitor.unsubscribe(currentMarketId, Me)


                Case 2
                    RemoveHandler BetdaqStream.pricesUpdated, AddressOf pricesStreamUpdated
            End Select

            ' The sheet and workbook names are blanked before Excel is released, so later Excel
            ' checks on this page see no sheet.
            excelSheet = ""
            excelWorkBook = ""


            If Not IsNothing(xl) Then
                xl.releaseExcel()
                xl = Nothing
            End If

            ' Tells auto-bets processing to stop, before the chart data and controls it may touch
            ' are removed.
            endAutoBetsProcessing = True

            clearChartData()

            removePricesControls()

            betsManagerPanel.Dispose()
            betsManagerMasterPanel.Dispose()
            pricesPanelTableLayoutPanel.Dispose()
            mainTopPanel.Dispose()
            mainFillPanel.Dispose()
            ' Disposing the timers stops further ticks reaching processRefreshTimerTick on a
            ' torn-down page.
            refreshTimer.Dispose()
            selectMarketTimer.Dispose()
            timeBeforeOffCheckTimer.Dispose()
            refreshSilksTimer.Dispose()

            BetsData.Dispose()
            gridInterface.Dispose()
            gridInterface = Nothing

            quickPickList.Dispose()

            If Not IsNothing(toteDividends) Then toteDividends.Dispose()

            If Not IsNothing(refreshBetsObj) Then
                refreshBetsObj.dispose()
            End If

            ' A page flagged retainThisTab has its contents released but is not disposed as a
            ' TabPage.
            If Not retainThisTab Then MyBase.Dispose(True)

        Catch ex As Exception

        End Try
    End Sub


    ''' <summary>
    ''' Disposing with true goes through stopAll, which calls MyBase.Dispose itself unless
    ''' retainThisTab is set. Finalizer-style calls go straight to the base. Exceptions are
    ''' swallowed.
    ''' </summary>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)


        Try


            If disposing Then
                stopAll()
            Else
                MyBase.Dispose(disposing)
            End If


        Catch ex As Exception

        End Try


    End Sub



    ''' <summary>
    ''' r is a BetsData row index. The unmatched bets form opens only when
    ''' gridProfitColumnClickUpdatesUnmatched is on.
    ''' </summary>
    Public Sub MouseDownProfit(ByVal r As Integer)

        Try
            If My.Settings.gridProfitColumnClickUpdatesUnmatched = True Then
                'unmatched bets form


                Dim f As UnmatchedBets = New UnmatchedBets(Me)
                ' Owning the form through MainForm ties it to the main window instead of this
                ' page.
                MainForm.AddOwnedForm(f)

                f.selecName = BetsData.Rows(r)("Selection")

                ' The form opens with its right edge at the cursor and centred vertically on it.
                ' With a height of 200 and mouse Y of 500, Top is 400.
                f.Top = MousePosition.Y - f.Height / 2
                f.Left = MousePosition.X - f.Width

                f.Show()
            End If

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Zero odds or zero ticks return the input unchanged. In tick mode the odds are snapped with
    ''' getNearestOdds (second argument 0) and then stepped up by getNextOdds ticks times. Negative
    ''' ticks skip the loop and return only the snapped odds.
    ''' </summary>
    Public Function addTicks(ByVal odds As Decimal, ByVal ticks As Integer, ByVal ticksAsPerc As Boolean) As Decimal
        'adds ticks to input odds
        If odds <> 0 And ticks <> 0 Then

            If ticksAsPerc = False Then

                odds = getNearestOdds(odds, 0, asianMarket)

                Dim i As Integer

                For i = 1 To ticks
                    odds = getNextOdds(odds, binaryMarket, asianMarket)
                Next

                addTicks = odds
            Else
                ' In percentage mode, ticks is a percent of the odds or of the odds minus one.
                ' With odds 3.0 and ticks 10, the decimal setting gives 3.3 and the other gives (2
                ' × 1.1) + 1 = 3.2, each then snapped.
                If My.Settings.calcTickPercAsDecimal Then

                    odds = getNearestOdds(CType(odds * (1 + (ticks / 100)), Decimal), 0, asianMarket)
                Else


                    odds = getNearestOdds(CType(((odds - 1) * (1 + (ticks / 100))) + 1, Decimal), 0, asianMarket)
                End If

                ' The percentage result is capped at 1000.
                If odds > 1000 Then odds = 1000

                Return odds
            End If
        Else
            Return odds
        End If

    End Function

    ''' <summary>
    ''' Mirrors addTicks but steps down with getPrevOdds and snaps with second argument 1. Zero odds
    ''' or zero ticks return the input unchanged.
    ''' </summary>
    Public Function minusTicks(ByVal odds As Decimal, ByVal ticks As Integer, ByVal ticksAsPerc As Boolean) As Decimal
        'subtract ticks from odds input
        If odds <> 0 And ticks <> 0 Then

            If ticksAsPerc = False Then

                odds = getNearestOdds(odds, 1, asianMarket)

                Dim i As Integer

                For i = 1 To ticks
                    odds = getPrevOdds(odds, binaryMarket, asianMarket)
                Next

                minusTicks = odds
            Else

                ' With odds 3.0 and ticks 10, the decimal setting gives 2.7 and the other gives (2
                ' × 0.9) + 1 = 2.8, each then snapped.
                If My.Settings.calcTickPercAsDecimal Then
                    odds = getNearestOdds(CType(odds * (1 - (ticks / 100)), Decimal), 1, asianMarket)
                Else
                    odds = getNearestOdds(CType(((odds - 1) * (1 - (ticks / 100))) + 1, Decimal), 1, asianMarket)
                End If
                ' The percentage result is floored at 1.01.
                If odds < 1.01 Then odds = 1.01

                Return odds


            End If
        Else
            Return odds
        End If

    End Function

    ''' <summary>
    ''' The result is never negative because the two odds are swapped into ascending order first.
    ''' The lower odds are snapped, then stepped with getNextOdds until they reach or pass the
    ''' higher odds. A higher value between ladder steps therefore counts the step that passes it.
    ''' </summary>
    Public Function getTickDiff(ByVal odds1 As Decimal, ByVal odds2 As Decimal) As Integer
        'Finds the number of ticks between 2 odds

        Dim tickcount As Integer

        tickcount = 0

        If odds1 > odds2 Then
            Dim odds As Decimal
            odds = odds1
            odds1 = odds2
            odds2 = odds
        End If

        odds1 = getNearestOdds(odds1, 1, asianMarket)


        ' A zero from getNearestOdds is replaced with 1.01 so the loop starts on a real price.
        If odds1 = 0 Then odds1 = 1.01


        Do While odds1 < odds2
            tickcount = tickcount + 1
            odds1 = getNextOdds(odds1, binaryMarket, asianMarket)
        Loop

        getTickDiff = tickcount

    End Function


    ''' <summary>
    ''' r is the BetsData row being laid off. Its Back Stake becomes the liability spread as lay
    ''' bets across every row with a different selectionId and handicap. Any error, such as zero lay
    ''' odds or a zero divisor, ends the method silently without placing bets.
    ''' </summary>
    Public Sub layToBackBetsClicked(ByVal r As Integer)

        'get odds backed on for in play bet


        Try

            Dim selecId As String = BetsData.Rows(r).Item("selectionId").ToString
            Dim handicap As String = BetsData.Rows(r).Item("handicap").ToString

            Dim layTotalLiab As Decimal

            layTotalLiab = getVal(BetsData.Rows(r)("Back Stake").ToString)

            Dim totalRows As Integer

            ' The arrays hold Rows.Count - 1 entries, room for every row except the clicked one.
            Dim layStake(BetsData.Rows.Count - 2) As Decimal
            Dim layOdds(BetsData.Rows.Count - 2) As Decimal

            Dim laySelecId(BetsData.Rows.Count - 2) As String
            Dim layHandicap(BetsData.Rows.Count - 2) As String

            Dim layMarketId(BetsData.Rows.Count - 2) As String
            Dim laySelecName(BetsData.Rows.Count - 2) As String

            Dim rowIndex As Integer

            Dim lastSelecId As String = selecId & "_" & handicap

            'need to extract BF style selection id to compare to drop down box string
            totalRows = -1

            Dim firstBet As Decimal
            firstBet = 0

            Dim allBetsCombinedLiab As Decimal

            For rowIndex = 0 To BetsData.Rows.Count - 1
                If (BetsData.Rows(rowIndex).Item("selectionId").ToString = selecId _
                            And BetsData.Rows(rowIndex).Item("handicap").ToString = handicap) = False Then

                    totalRows = totalRows + 1


                    laySelecName(totalRows) = BetsData.Rows(rowIndex).Item("Selection").ToString
                    layMarketId(totalRows) = BetsData.Rows(rowIndex).Item("MarketId").ToString
                    laySelecId(totalRows) = BetsData.Rows(rowIndex).Item("selectionId").ToString
                    layHandicap(totalRows) = BetsData.Rows(rowIndex).Item("handicap").ToString


                    layOdds(totalRows) = getOdds(BetsData.Rows(rowIndex).Item("Lay Odds 1").ToString)
                    ' Each starting stake is liability divided by lay odds.
                    layStake(totalRows) = CType((1 / layOdds(totalRows)) * layTotalLiab, Decimal)

                    ' The first other row contributes its lay liability, stake × (odds − 1). Later
                    ' rows add only their stakes.
                    If totalRows = 0 Then
                        firstBet = CType(layStake(totalRows) * (layOdds(totalRows) - 1), Decimal)

                    Else
                        allBetsCombinedLiab = allBetsCombinedLiab + layStake(totalRows)

                    End If

                End If
            Next

            Dim calcFactor As Decimal

            ' With liability 10 and other rows at odds 2 and 4, the starting stakes are 5 and 2.5.
            ' firstBet is 5 and the sum is 2.5, so calcFactor = 10 / (5 − 2.5) = 4. If firstBet
            ' equals the sum, the division throws.
            calcFactor = CType(layTotalLiab / (-(allBetsCombinedLiab - firstBet)), Decimal)

            For rowIndex = 0 To totalRows
                ' In the example the scaled stakes are 20 and 10, rounded to 2 decimal places.
                layStake(rowIndex) = System.Math.Round(CType(layStake(rowIndex) * calcFactor, Decimal), 2)
            Next

            placeLayToBackBets(selecId, layTotalLiab, layMarketId, laySelecId, laySelecName, layHandicap, layOdds, layStake)


        Catch ex As Exception

        End Try


    End Sub

    ''' <summary>
    ''' Bets go straight to multiBet when the new bets manager is off, verify is unticked or
    ''' interface type is 1. Otherwise they are loaded into betsManagerPanel for the user to place.
    ''' </summary>
    Public Sub placeLayToBackBets(ByVal selecId As String, ByVal liab As Decimal, ByVal layMarketId() As String,
                                  ByVal laySelecId() As String, ByVal laySelecName() As String,
                                  ByVal layHandicap() As String, ByVal layOdds() As Decimal, ByVal layStake() As Decimal)

        Try

            Dim rowIndex As Integer

            Dim nextplace As Integer

            Dim reqInitiatedMarketIds() As String = Nothing
            Dim reqInitiatedSelecNames() As String = Nothing

            Dim reqInitiatedbuySell() As String = Nothing

            Dim reqInitiatedHandicaps() As String = Nothing
            Dim reqInitiatedOdds() As String = Nothing
            Dim reqInitiatedStakes() As String = Nothing
            Dim reqInitiatedSelecIds() As String = Nothing

            Dim reqInitiatedKeys() As String = Nothing



            Dim intPersist() As Integer = Nothing

            Dim intMinsToStart() As Integer = Nothing

            Dim amountMatched() As Decimal = Nothing
            Dim lastMatchedPrice() As Decimal = Nothing
            Dim reason() As String = Nothing


            Dim marketIndex As Byte


            If showPlaceMarketSelected = True Then
                marketIndex = 2
            Else
                marketIndex = 1
            End If

            Dim continuePlace As Boolean

            continuePlace = True


            If Not My.Settings.useNewBetsManager Or Not verifyBetsCheckBox.Checked Or betfairInterfaceType = 1 Then

                ' The confirm dialog lists each lay as name, stake and odds on its own line.
                ' Answering No places nothing.
                If verifyBetsCheckBox.Checked = True Then
                    Dim vtext As String = ""
                    'allow user to abort placement of bets at this stage


                    For rowIndex = 0 To laySelecId.Length - 1

                        vtext = vtext & laySelecName(rowIndex) & " " & currencySymbol & FormatNumber(layStake(rowIndex), -1) & " @ " & FormatNumber(layOdds(rowIndex), -1)
                        If rowIndex < laySelecId.Length - 1 Then vtext = vtext & vbLf
                    Next


                    Dim result As MsgBoxResult = MsgBox("Place Following Lay Bets?" & vbLf & vbLf & vtext, MsgBoxStyle.YesNo + MsgBoxStyle.SystemModal, "Lay To Back")

                    If result = MsgBoxResult.Yes Then
                    Else
                        'msgbox NO
                        continuePlace = False
                    End If
                End If

                If continuePlace = True Then

                    ' Setting refreshBetsActive makes processRefreshTimerTick request bets on
                    ' every tick while these bets settle.
                    refreshBetsActive = True

                    Dim marketCount As Byte

                    ' Runs once, because each lay row already carries its own market id. The pass
                    ' builds the request arrays from slot 1 and calls multiBet.
                    For marketCount = 1 To 1


                        ' Most request arrays are filled from index 1, while reason,
                        ' reqInitiatedKeys and lastLayToBackBetIds are filled from index 0. Two
                        ' lay rows give market ids at 1 and 2 and keys 0 and 1.
                        nextplace = 0

                        For rowIndex = 0 To laySelecId.Length - 1


                            nextplace = nextplace + 1

                            ReDim Preserve reqInitiatedMarketIds(nextplace)
                            ReDim Preserve reqInitiatedHandicaps(nextplace)

                            ReDim Preserve reqInitiatedSelecIds(nextplace)
                            ReDim Preserve reqInitiatedSelecNames(nextplace)
                            ReDim Preserve reqInitiatedbuySell(nextplace)
                            ReDim Preserve reqInitiatedOdds(nextplace)
                            ReDim Preserve reqInitiatedStakes(nextplace)

                            ReDim Preserve reqInitiatedKeys(nextplace - 1)

                            ReDim Preserve reason(nextplace)

                            ReDim Preserve intPersist(nextplace)

                            ReDim Preserve intMinsToStart(nextplace)

                            ReDim Preserve amountMatched(nextplace)
                            ReDim Preserve lastMatchedPrice(nextplace)

                            ReDim Preserve lastLayToBackBetIds(nextplace - 1)


                            reqInitiatedMarketIds(nextplace) = layMarketId(rowIndex)
                            reqInitiatedHandicaps(nextplace) = layHandicap(rowIndex)
                            reqInitiatedSelecIds(nextplace) = laySelecId(rowIndex)
                            reqInitiatedSelecNames(nextplace) = laySelecName(rowIndex)
                            reqInitiatedbuySell(nextplace) = "L"

                            reqInitiatedOdds(nextplace) = layOdds(rowIndex)
                            reqInitiatedStakes(nextplace) = layStake(rowIndex)


                            ' Each key is the zero-based slot that placeLayToBackBetsCallBack
                            ' writes the returned bet id into.
                            reqInitiatedKeys(nextplace - 1) = nextplace - 1

                            lastLayToBackBetIds(nextplace - 1) = ""

                            reason(nextplace - 1) = "Lay To Back Clicked"

                            intPersist(nextplace) = 0

                            intMinsToStart(nextplace) = 0

                            amountMatched(nextplace) = 0
                            lastMatchedPrice(nextplace) = -1

                        Next

                        ' The persist, minutes, matched and last-price arrays are set to Nothing,
                        ' so multiBet receives Nothing for them.
                        intPersist = Nothing
                        intMinsToStart = Nothing
                        amountMatched = Nothing
                        lastMatchedPrice = Nothing


                        lastLayToBackSelecId = selecId

                        multiBet(reason, reqInitiatedMarketIds, reqInitiatedHandicaps, reqInitiatedSelecIds, reqInitiatedSelecNames, reqInitiatedbuySell, reqInitiatedOdds, reqInitiatedStakes,
                                 Nothing, Nothing, intPersist, intMinsToStart, amountMatched, lastMatchedPrice, Nothing, Nothing,
                                 "Last action Placed Lay To Back Bets", True, Nothing, reqInitiatedKeys, True, False, AddressOf placeLayToBackBetsCallBack,
                                 False, False, False, False, False, False, False, False, Nothing)

                    Next
                End If

            Else

                ' The future position arrays are resized to the runner count, which clears them
                ' before the manager rows are added.
                ReDim futurePosition(marketDetails.runners.Length - 1)

                ReDim futureIfWin(marketDetails.runners.Length - 1)
                ReDim futureIfLose(marketDetails.runners.Length - 1)

                Dim marketBCIndex As Byte = 0 'when used with betsManagerPanel.addNewBet these monumentously dumb indices are supposed to equal rows in the market display grid. They are ONE less (the first row being zero)!


                ' Later checkboxes override earlier ones. With keep in play and SP in play both
                ' ticked, marketBCIndex ends as 2.
                If keepInPlayCheckbox.Checked = True Then
                    marketBCIndex = 1
                End If
                If spInPlayCheckBox.Checked = True Then
                    marketBCIndex = 2
                End If
                If keepTickOffsetInPlayCB.Checked = True Then
                    marketBCIndex = 3
                End If
                If keepTickOffsetSPCB.Checked = True Then
                    marketBCIndex = 4
                End If


                If betsManagerDisplayed = False Then
                    toggleBetsManagerDisplayed()
                End If

                ' Lay rows are matched to runners by name, and rows with no matching name are
                ' skipped. rCount is left at the match and supplies the grid row and the runner
                ' handicap.
                For rowIndex = 0 To laySelecId.Length - 1
                    Dim matchFound As Boolean
                    matchFound = False
                    Dim rCount As Integer
                    For rCount = 0 To marketDetails.runners.Length - 1
                        If laySelecName(rowIndex) = marketDetails.runners(rCount).name Then

                            matchFound = True
                            Exit For
                        End If
                    Next


                    If matchFound = True Then

                        betsManagerPanel.addNewBet(laySelecId(rowIndex), marketDetails.runners(rCount).handicap, rCount, "L", CType(layOdds(rowIndex), Decimal), CType(layStake(rowIndex), Decimal), False, False, marketBCIndex, True, False, False, False, True)

                    End If
                Next

                'add blank row
                betsManagerPanel.addNewBet(0, 0, 0, "", 0, 0, False, False, 0, False, True, True, True, False)

                ' The focus goes to the top new bet after the blank row is added.
                betsManagerPanel.focusTopNewBet()

            End If

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Each result key selects the lastLayToBackBetIds slot. The id is newBetId when updateBets
    ''' holds an entry, otherwise the placed bet's betId. checkLayToBackBetResults runs after every
    ''' slot is filled.
    ''' </summary>
    Public Sub placeLayToBackBetsCallBack(ByVal results As MultiBetResults)

        For rCount As Integer = 0 To results.key.Length - 1

            If IsNothing(results.updateBets(rCount)) Then
                lastLayToBackBetIds(results.key(rCount)) = results.bets(rCount).betId.ToString
            Else
                lastLayToBackBetIds(results.key(rCount)) = results.updateBets(rCount).newBetId.ToString
            End If
        Next


        checkLayToBackBetResults()

    End Sub


End Class
