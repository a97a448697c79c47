' Works on one market page's selection grid, where each row of the BetsData table is a selection
' addressed by its index r. followTrades marks a trade's row as matched (BetStatus "3" or "4") and
' stores the stake that closes it at the level profit odds. TakeLevelProfit reads that stake back
' to place the closing bet. Other methods react to grid clicks (odds offsets, charts, stop loss
' form) or empty the price and ladder panels. When this page is the top-level page, it keeps the
' grids of the pages in TabControl2 in step with its own.
Imports System.Net.WebSockets
Imports Newtonsoft.Json
Imports System.Net.Http
Imports Newtonsoft.Json.Linq
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Data
Imports Microsoft.Web.WebView2.Core
Imports System.Runtime.Remoting.Contexts
Imports Microsoft.Web.WebView2.WinForms
Imports System.Diagnostics
Imports System.IO.Compression
Imports ICSharpCode.SharpZipLib.Zip
Imports System.Math

Partial Public Class betfairTabPage
    Inherits TabPage

    ''' <summary>
    ''' Places the bet that greens up row r, at the level profit odds or the alternative ones when
    ''' altProfit is True. Trading mode applies only when the check box is on and the market is not
    ''' binary; any other case takes the standard grid branch. Only in trading mode does a return of
    ''' 1 from backLaySelection mark the row closed, which stops a second close. Exceptions are
    ''' dropped without being logged.
    ''' </summary>
    Public Sub TakeLevelProfit(ByVal r As Integer, ByVal altProfit As Boolean)
        Try
            If tradingModeCheckBox.Checked = True And binaryMarket = False Then
                ' A zero trading-mode stake means followTrades found no matched trade or no odds
                ' for that side, so nothing is placed.
                If (getVal(BetsData.Rows(r).Item("TradingModeLevelProfitStake").ToString) <> 0 And altProfit = False) Or (getVal(BetsData.Rows(r).Item("AltTradingModeLevelProfitStake").ToString) <> 0 And altProfit = True) Then

                    ' Only a wholly matched back ("3") or lay ("4") can be closed; open or already
                    ' closed rows fall through silently.
                    If BetsData.Rows(r).Item("BetStatus").ToString = "3" Or BetsData.Rows(r).Item("BetStatus").ToString = "4" Then

                        If marketSuspended = True Then
                            updateActionLabel("Bet not placed, market is suspended.", Color.Red)
                            Return
                        End If

                        ' Row 0 holding "No Market" marks a grid with no loaded market, whatever r
                        ' is.
                        If BetsData.Rows.Item(0)("Selection") = "No Market" Then
                            MsgBox("There is no current market", MsgBoxStyle.SystemModal)
                            Return
                        End If

                        Dim odds As String
                        Dim levelStake As Decimal
                        Dim originalStake As Decimal
                        Dim levelLiability As Decimal
                        If altProfit = False Then
                            odds = BetsData.Rows(r).Item("LevelProfitOdds").ToString
                            levelStake = getVal(BetsData.Rows(r).Item("TradingModeLevelProfitStake").ToString)
                        Else
                            odds = BetsData.Rows(r).Item("AltLevelProfitOdds").ToString
                            levelStake = getVal(BetsData.Rows(r).Item("AltTradingModeLevelProfitStake").ToString)
                        End If

                        ' getVal of missing odds gives 0, which would also make the liability
                        ' checks below meaningless.
                        If getVal(odds) = 0 Then
                            MsgBox("There are no odds available", MsgBoxStyle.SystemModal)
                            Return
                        End If

                        Select Case BetsData.Rows(r)("BetStatus").ToString

                            Case "3"

                                ' For a matched back, originalStake holds the back's profit if the
                                ' selection wins, and levelLiability holds what the closing lay
                                ' loses then.
                                originalStake = Math.Round((getVal(BetsData.Rows(r).Item("MatchedOdds").ToString) - 1) * getVal(BetsData.Rows(r).Item("RequestedStake").ToString), 2)
                                levelLiability = Math.Round((getVal(odds) - 1) * levelStake, 2)

                                ' Allows the close unless the win-side result drops below losing
                                ' the whole back stake. Example: back 10 at 3.0 gives 20; level
                                ' odds 2.5 and stake 12 give liability 18; 20 - 18 = 2 >= -10, so
                                ' a lay of 12.00 at 2.5 is sent, leaving +2 either way.
                                If originalStake - levelLiability >= getVal(BetsData.Rows(r).Item("RequestedStake").ToString) * -1 Then
                                    ' Setting BetStatus to "0" takes the row out of the "3"/"4"
                                    ' states that both followTrades and this method act on.
                                    If backLaySelection("Trading mode green up", r, "L", odds, Format(levelStake, "0.00"), True, False, False, True, True, False, True, -2D, -1, -1, False, False, False, False, 0D, False, 0D, False, False, Nothing, BetsData.Rows(r).Item("SelectionId").ToString, False, "", 0, False, False, -1, False) = 1 Then
                                        BetsData.Rows(r)("BetStatus") = "0"
                                    End If
                                Else
                                    MsgBox("Request to close trade not placed because it would result in a bigger loss than your original liability.", MsgBoxStyle.SystemModal)
                                End If

                            Case "4"

                                ' For a matched lay, originalStake is the lay's liability and
                                ' levelLiability is the closing back's profit if the selection
                                ' wins.
                                levelLiability = Math.Round((getVal(odds) - 1) * levelStake, 2)
                                originalStake = Math.Round((getVal(BetsData.Rows(r).Item("MatchedOdds").ToString) - 1) * getVal(BetsData.Rows(r).Item("RequestedStake").ToString), 2)

                                ' Subtracting originalStake on both sides makes this test the same
                                ' as levelLiability >= 0. Example: lay 10 at 3.0 gives liability
                                ' 20; level odds 4.0 and stake 7.50 give 22.5; a back of 7.50 at
                                ' 4.0 is sent, leaving +2.5 either way.
                                If levelLiability - originalStake >= originalStake * -1 Then
                                    If backLaySelection("Trading mode green up", r, "B", odds, Format(levelStake, "0.00"), True, False, False, True, True, False, True, -2D, -1, -1, False, False, False, False, 0D, False, 0D, False, False, Nothing, BetsData.Rows(r).Item("SelectionId").ToString, False, "", 0, False, False, -1, False) = 1 Then
                                        BetsData.Rows(r)("BetStatus") = "0"
                                    End If
                                Else
                                    MsgBox("Request to close trade not placed because it would result in a bigger loss than your original liability.", MsgBoxStyle.SystemModal)
                                End If

                        End Select

                    End If
                End If
            Else
                ' Standard grid: the side and stake come from the row's own LevelProfit columns
                ' rather than from followTrades. Here the odds reach backLaySelection as a number,
                ' not a string, and its result is not checked.
                If altProfit = False Then

                    ' A stake under 0.01 or an empty bet type means there is no green-up to place.
                    If BetsData.Rows(r).Item("LevelProfitBetType").ToString <> "" And getVal(BetsData.Rows(r).Item("LevelProfitStake").ToString) >= 0.01 Then
                        If BetsData.Rows(r).Item("LevelProfitBetType").ToString = "B" Then
                            backLaySelection("Standard grid green up", r, "B", getVal(BetsData.Rows(r).Item("LevelProfitOdds").ToString), Format(getVal(BetsData.Rows(r).Item("LevelProfitStake").ToString), "0.00"), False, False, False, True, True, False, True, -2D, -1, -1, False, False, False, False, 0D, False, 0D, False, False, Nothing, BetsData.Rows(r).Item("SelectionId").ToString, False, "", 0, False, False, -1, False)
                        Else
                            backLaySelection("Standard grid green up", r, "L", getVal(BetsData.Rows(r).Item("LevelProfitOdds").ToString), Format(getVal(BetsData.Rows(r).Item("LevelProfitStake").ToString), "0.00"), False, False, False, True, True, False, True, -2D, -1, -1, False, False, False, False, 0D, False, 0D, False, False, Nothing, BetsData.Rows(r).Item("SelectionId").ToString, False, "", 0, False, False, -1, False)
                        End If
                    End If
                Else
                    If BetsData.Rows(r).Item("AltLevelProfitBetType").ToString <> "" And getVal(BetsData.Rows(r).Item("AltLevelProfitStake").ToString) >= 0.01 Then
                        ' Only the first character of the alternative bet type decides between
                        ' back and lay; anything other than "B", including lower case, places a
                        ' lay.
                        If Mid(BetsData.Rows(r).Item("AltLevelProfitBetType").ToString, 1, 1) = "B" Then
                            backLaySelection("Standard grid green up", r, "B", getVal(BetsData.Rows(r).Item("AltLevelProfitOdds").ToString), Format(getVal(BetsData.Rows(r).Item("AltLevelProfitStake").ToString), "0.00"), False, False, False, True, True, False, True, -2D, -1, -1, False, False, False, False, 0D, False, 0D, False, False, Nothing, BetsData.Rows(r).Item("SelectionId").ToString, False, "", 0, False, False, -1, False)
                        Else
                            backLaySelection("Standard grid green up", r, "L", getVal(BetsData.Rows(r).Item("AltLevelProfitOdds").ToString), Format(getVal(BetsData.Rows(r).Item("AltLevelProfitStake").ToString), "0.00"), False, False, False, True, True, False, True, -2D, -1, -1, False, False, False, False, 0D, False, 0D, False, False, Nothing, BetsData.Rows(r).Item("SelectionId").ToString, False, "", 0, False, False, -1, False)
                        End If
                    End If
                End If

            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Trading mode: the row of a trade (BetStatus "1" a back, "2" a lay, BetRef its bet) turns
    ''' "3" or "4" once the bet is wholly matched, with its MatchedOdds; such a row's
    ''' TradingModeLevelProfitStake (and the Alt one) is the stake that closes the trade alone at
    ''' the level profit odds, for TakeLevelProfit. Called by the bets refresh after calcGreenUp.
    ''' </summary>
    Public Sub followTrades(ByVal bets As List(Of MUBet))
        For Each row As DataRow In BetsData.Rows
            Dim ref As String = row("BetRef").ToString
            ' A back or lay is taken as matched once no bet in the list with its BetRef is still
            ' unmatched (U). A ref that is absent from the list makes Find return Nothing, so the
            ' row keeps its status.
            If (row("BetStatus").ToString = "1" Or row("BetStatus").ToString = "2") AndAlso Not bets.Exists(Function(b) b.betId.ToString = ref And b.betStatus = BetStatusEnum.U) Then
                Dim matched As MUBet = bets.Find(Function(b) b.betId.ToString = ref)
                If Not IsNothing(matched) Then
                    row("MatchedOdds") = matched.price.ToString
                    row("BetStatus") = If(row("BetStatus").ToString = "1", "3", "4")
                End If
            End If
            ' Runs on every refresh, so the closing stakes follow the current level profit odds.
            ' Example: 10 matched at 3.0 gives value 30; level odds 2.5 give a stake of 12.00, and
            ' odds 4.0 give 7.50.
            If row("BetStatus").ToString = "3" Or row("BetStatus").ToString = "4" Then
                Dim value As Decimal = getVal(row("RequestedStake").ToString) * getVal(row("MatchedOdds").ToString)
                ' Odds of zero or missing leave the earlier stake in place rather than dividing by
                ' zero.
                If getVal(row("LevelProfitOdds").ToString) > 0 Then row("TradingModeLevelProfitStake") = Math.Round(value / getVal(row("LevelProfitOdds").ToString), 2).ToString
                If getVal(row("AltLevelProfitOdds").ToString) > 0 Then row("AltTradingModeLevelProfitStake") = Math.Round(value / getVal(row("AltLevelProfitOdds").ToString), 2).ToString
            End If
        Next
    End Sub

    ''' <summary>
    ''' nme picks the row's back or lay offset and the direction of a one-step change.
    ''' displayOffsetPrices is then called with the matching code ("B-", "B+", "L-", "L+"); any
    ''' other name changes nothing. The offsets have no bounds here.
    ''' </summary>
    Public Sub IncDecOddsClick(ByVal r As Integer, ByVal nme As String)
        Try
            If nme = "dec b odds" Then
                BetsData.Rows(r).Item("backOddsOffset") = getVal(BetsData.Rows(r).Item("backOddsOffset").ToString) - 1
                displayOffsetPrices(r, "B-")
            End If

            If nme = "inc b odds" Then
                BetsData.Rows(r).Item("backOddsOffset") = getVal(BetsData.Rows(r).Item("backOddsOffset").ToString) + 1
                displayOffsetPrices(r, "B+")
            End If

            If nme = "dec l odds" Then
                BetsData.Rows(r).Item("layOddsOffset") = getVal(BetsData.Rows(r).Item("layOddsOffset").ToString) - 1
                displayOffsetPrices(r, "L-")
            End If

            If nme = "inc l odds" Then
                BetsData.Rows(r).Item("layOddsOffset") = getVal(BetsData.Rows(r).Item("layOddsOffset").ToString) + 1
                displayOffsetPrices(r, "L+")
            End If

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Each loop takes Controls(0) until the collection is empty, because removing a control shifts
    ''' the ones after it down. This avoids the skipped items that a For loop over a shrinking
    ''' collection would give.
    ''' </summary>
    Private Sub removePricesControls()
        Try
            pricesPanelTableLayoutPanel.removeAllGrids()
            Dim control As Object
            While Not pricesHeaderRightPanel.Controls.Count = 0
                control = pricesHeaderRightPanel.Controls(0)
                pricesHeaderRightPanel.Controls.Remove(control)
                ' Hidden out of its panel: a button paints with its parent's colour, and a sort
                ' box emptied there has no item to paint.
                If TypeOf (control) Is MyButton Or TypeOf (control) Is MyComboBox Then control.Visible = False
            End While

            While Not laddersContainer.panel1.Controls.Count = 0
                control = laddersContainer.panel1.Controls(0)
                laddersContainer.panel1.Controls.Remove(control)
                ' Only LadderPanel instances are disposed. Every other control is just detached
                ' from its parent (a button hidden, as in the header above).
                If TypeOf (control) Is LadderPanel Then
                    control.Dispose()
                End If
                If TypeOf (control) Is MyButton Then control.Visible = False
            End While
            While Not laddersContainer.panel2.Controls.Count = 0
                control = laddersContainer.panel2.Controls(0)
                laddersContainer.panel2.Controls.Remove(control)
            End While

            ' The scroll position is reset before the content controls are removed, so the panel
            ' starts at its left edge when new content is added.
            pricesPanel.ContentPanel.HorizontalScroll.Value = 0
            While Not pricesPanel.ContentPanel.Controls.Count = 0
                control = pricesPanel.ContentPanel.Controls(0)
                pricesPanel.ContentPanel.Controls.Remove(control)
            End While
        Catch ex As Exception
            logDiagnostic(Me, ex.ToString, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Row r is passed as an index, and the hide calls take it as a string.
    ''' </summary>
    Public Sub selectionClick(ByVal r As Integer, ByVal rightClick As Boolean)
        Try
            If BetsData.Rows.Count = 0 Then Return
            ' With the hide hot key held, a left click hides row r and a right click unhides every
            ' row; no chart is opened.
            If My.Settings.hideSelectionHotKeyEnabled = True AndAlso hideSelectionKeyDown = True Then
                If rightClick = False Then
                    gridInterface.grid.hideSelection(r.ToString)
                Else
                    For i As Integer = 0 To BetsData.Rows.Count - 1
                        gridInterface.grid.unhideSelection(i.ToString)
                    Next
                End If
                Return
            End If

            ' Historic markets and non-Asian markets use the in-app SelectionChart; an Asian
            ' market that is also historic only gets a message.
            If asianMarket = False Or Me.historicMarket = True Then
                If asianMarket Then
                    MsgBox("Historical charts are not available for Asian markets.", MsgBoxStyle.SystemModal)
                    Return
                End If
                Dim sw As New Stopwatch
                Dim chf As New SelectionChart(Me)
                chf.idx = r
                sw.Reset()
                sw.Start()
                chf.Show()
                sw.Stop()
                ' Owner is set after Show, once the chart form is already on screen.
                chf.Owner = MainForm
                Return
            End If

            ' A live Asian market opens an exchange graph page keyed by market id, selection id
            ' and handicap.
            Dim chb As New BetfairPopupChart
            Dim etype = marketDetails.eventType
            chb.Owner = MainForm
            chb.Show()
            ' Select Case 1 always takes Case 1; the Case 2 address is never used.
            Select Case 1
                Case 1
                    chb.showChart("https://graphs.betfair.com/" & marketDetails.completeMarketId & "/" & marketDetails.runners(r).selectionId & "/" & marketDetails.runners(r).handicap, Me.currentMarket)
                Case 2
                    chb.showChart("https://data.betdaq.com/#/gbe.exchange.datasite/" & marketDetails.completeMarketId & "/1/GBP/" & marketDetails.runners(r).selectionId, Me.currentMarket)
                Case Else
            End Select
        Catch ex As Exception
            logDiagnostic(Me, ex.ToString, Nothing)
        End Try

    End Sub

    Public Sub conditionalBetColClicked(ByVal r As Integer)
        ' The stop loss form is created once and reused, so each click adds selection r to the
        ' same form instead of opening another.
        If IsNothing(stopLBetsForm) Then stopLBetsForm = New StopLossBetsForm(Me)
        stopLBetsForm.addSelection(r, False)
        stopLBetsForm.Show()
    End Sub

    Private Sub ladderChartClick(r As Integer)
        Try
            Dim chb As BetfairPopupChart
            ' As in selectionClick, Select Case 1 always runs Case 1, so a ladder click opens only
            ' the SelectionChart.
            Select Case 1

                Case 1
                    Dim chf As New SelectionChart(Me)
                    chf.idx = r
                    chf.Visible = False
                    chf.Show()
                    chf.Visible = True
                    chf.Owner = MainForm

                Case 2
                    chb = New BetfairPopupChart()
                    chb.Owner = MainForm
                    chb.Show()
                    chb.showChart("https://data.betdaq.com/#/gbe.exchange.datasite/" & marketDetails.completeMarketId & "/1/GBP/" & marketDetails.runners(r).selectionId, Me.currentMarket)

            End Select

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Runs only on a top-level page (parentTabPage is Nothing). Table row 0 holds this page's grid
    ''' and row i holds the grid of TabControl2 page i - 1. Each grid recomputes its size with
    ''' setSize, and its resulting h becomes that row's height.
    ''' </summary>
    Public Sub resizeTableLayout()
        Try

            If IsNothing(parentTabPage) Then
                For i = 0 To pricesPanelTableLayoutPanel.rowCount - 1
                    Dim g As StandardGridPanel
                    If i = 0 Then
                        g = gridInterface
                    Else
                        Dim tp As betfairTabPage = CType(TabControl2.TabPages(i - 1), betfairTabPage)
                        g = tp.gridInterface
                    End If
                    g.setSize()

                    pricesPanelTableLayoutPanel.setGridHeight(i, g.h)

                Next
            End If

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' The header state of every child page's grid is toggled along with this one. A child starting
    ''' in the other state therefore stays opposite.
    ''' </summary>
    Public Sub toggleColumnHeadersVisible()
        Try
            gridInterface.toggleColumnHeadersVisible()
            If TabControl2.TabCount > 0 Then
                For i As Integer = 0 To TabControl2.TabCount - 1
                    Dim tp As betfairTabPage = CType(TabControl2.TabPages(i), betfairTabPage)
                    tp.gridInterface.toggleColumnHeadersVisible()
                Next
            End If
            ' Header visibility changes each grid's height, so the table rows are resized after
            ' all the grids are toggled.
            resizeTableLayout()


        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' The visibility of the header panel is flipped once.
    ''' </summary>
    Public Sub toggleStakeButtonsVisible()
        Try
            pricesHeaderPanel.Visible = Not pricesHeaderPanel.Visible
            gridInterface.stakeButtonsVisible = pricesHeaderPanel.Visible
            If TabControl2.TabCount > 0 Then
                For i As Integer = 0 To TabControl2.TabCount - 1
                    Dim tp As betfairTabPage = CType(TabControl2.TabPages(i), betfairTabPage)
                    ' Each child grid gets the parent's new value rather than flipping its own, so
                    ' every grid ends up matching the parent.
                    tp.gridInterface.stakeButtonsVisible = pricesHeaderPanel.Visible
                Next
            End If
        Catch ex As Exception

        End Try
    End Sub

End Class
