Imports System.Threading

Partial Public Class betfairTabPage
    Inherits TabPage

#Region "Mirror accounts and field bets"

    ''' <summary>
    ''' User names of the six linked (mirror) accounts; an empty name is an unused slot. Slot i
    ''' goes with mirrorSessionToken(i).
    ''' </summary>
    Public mirrorUserName() As String = {"", "", "", "", "", ""}
    ''' <summary>
    ''' Percentage of a back stake placed again on each mirror account: 40 places 40% of it.
    ''' </summary>
    Public mirrorBackPerc() As Decimal = {100D, 100D, 100D, 100D, 100D, 100D}
    ''' <summary>
    ''' Percentage of a lay stake placed again on each mirror account.
    ''' </summary>
    Public mirrorLayPerc() As Decimal = {100D, 100D, 100D, 100D, 100D, 100D}

    ''' <summary>
    ''' Number of field bets sent from this tab; backField adds one per request.
    ''' </summary>
    Public fieldBetId As Integer

    ''' <summary>
    ''' Raised when the request throttle limit is changed, so the tab can re-read it.
    ''' </summary>
    Public Shared Event throttleLimitChanged()

#End Region

#Region "Quick pick list"

    ''' <summary>
    ''' Adds to the quick-pick list every market of the tree that the market key names ("UK WIN",
    ''' "GREYHOUNDS PLACE", "SOCCER CS", "TENNIS", ... or "CUSTOM" for the given nodes). options is
    ''' passed to the tree's own filters ("A" all, "T" after today only, "" the today setting);
    ''' timeWindow, when given, keeps only markets starting from timeWindow(0) to timeWindow(1);
    ''' venue, when not empty, keeps only markets whose path holds it. With separateTabs each venue
    ''' goes to its own tab: the first to this one, the next ones to the tabs found by their reuse
    ''' index, or to new tabs. With winAndPlacePairs the place market of each win market follows it.
    ''' </summary>
    Public Sub addMarkets(ByVal marketKey As String, ByVal separateTabs As Boolean, ByVal winAndPlacePairs As Boolean, ByVal customNodes() As eventTreeNode, ByVal withScores As Boolean, ByVal options As String, ByVal timeWindow() As Date, ByVal venue As String, ByVal openAllMarketsInCurrentTab As Boolean)
        Try
            Dim nodes() As eventTreeNode = Nothing
            Dim tree As MyTreeView = MainForm.selectMarketTreeFrm.selectMarketTree

            Select Case marketKey
                Case "CUSTOM"
                    nodes = customNodes
                Case "GER WIN"
                    nodes = tree.getAllGERHorseRacingWin(options)
                Case "GER PLACE"
                    nodes = tree.getAllGERHorseRacingPlace(options)
                Case "RSA WIN"
                    nodes = tree.getAllRSAHorseRacingWin(options)
                Case "RSA PLACE"
                    nodes = tree.getAllRSAHorseRacingPlace(options)
                Case "TENNIS"
                    If IsNothing(timeWindow) Then
                        nodes = tree.getAllInPlayTennis(withScores, False, Now, Now)
                    Else
                        nodes = tree.getAllInPlayTennis(withScores, True, timeWindow(0), timeWindow(1))
                    End If
                Case Else
                    nodes = findTreeMarkets(tree.Nodes, marketKey, options)
            End Select

            If IsNothing(nodes) Then Exit Sub

            Dim added As New ArrayList
            For Each nde As eventTreeNode In nodes
                If IsNothing(nde) Then Continue For
                If Not IsNothing(timeWindow) AndAlso timeWindow.Length > 1 AndAlso Not IsNothing(nde.bfEvent.startTime) Then
                    If CDate(nde.bfEvent.startTime) < timeWindow(0) Or CDate(nde.bfEvent.startTime) > timeWindow(1) Then Continue For
                End If
                If venue <> "" AndAlso InStr(nde.path, venue, CompareMethod.Text) = 0 Then Continue For
                added.Add(nde)
                If winAndPlacePairs Then
                    Dim placeNde As eventTreeNode = findPlaceMarket(nde)
                    If Not IsNothing(placeNde) Then added.Add(placeNde)
                End If
            Next

            Dim lastVenue As String = Nothing
            Dim target As betfairTabPage = Me
            For Each nde As eventTreeNode In added
                If separateTabs And Not openAllMarketsInCurrentTab Then
                    Dim thisVenue As String = venueOf(nde)
                    If thisVenue <> lastVenue Then
                        lastVenue = thisVenue
                        venueCount += 1
                        If venueCount = 1 Then
                            target = Me
                        Else
                            reuseTab += 1
                            addMarketsTab = getReuseTab(reuseTab)
                            If IsNothing(addMarketsTab) Then
                                addMarketsTab = New betfairTabPage(False, Nothing, 0, 0)
                                addMarketsTab.reuseTabIndex = reuseTab
                                MainForm.TabControl1.TabPages.Add(addMarketsTab)
                            End If
                            addMarketsTab.quickPickList.clearList()
                            target = addMarketsTab
                        End If
                    End If
                End If
                target.quickPickList.addMarket(nde)
            Next

            If added.Count > 0 Then
                eventsAdded = True
                sortQuickPickList()
                If Not IsNothing(addMarketsTab) Then addMarketsTab.sortQuickPickList()
            End If
        Catch ex As Exception
            logDiagnostic(Me, "addMarkets " & marketKey & ":" & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' The venue part of a market's tree path: the path without its last segment.
    ''' </summary>
    Private Function venueOf(ByVal nde As eventTreeNode) As String
        Dim i As Integer = InStrRev(nde.path, "\")
        If i > 1 Then Return Mid(nde.path, 1, i - 1) Else Return nde.path
    End Function

    ''' <summary>
    ''' The place market ("To Be Placed") that stands beside a win market in the tree, or Nothing.
    ''' </summary>
    Private Function findPlaceMarket(ByVal winNde As eventTreeNode) As eventTreeNode
        If IsNothing(winNde.Parent) Then Return Nothing
        For Each n As TreeNode In winNde.Parent.Nodes
            Dim e As eventTreeNode = TryCast(n, eventTreeNode)
            If Not IsNothing(e) AndAlso Not e Is winNde AndAlso InStr(e.Text.ToUpper, "TO BE PLACED") <> 0 AndAlso
                Not IsNothing(e.bfEvent.startTime) AndAlso Not IsNothing(winNde.bfEvent.startTime) AndAlso
                CDate(e.bfEvent.startTime) = CDate(winNde.bfEvent.startTime) Then
                Return e
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Walks the market tree and returns the markets (nodes with a start time) that the market key
    ''' names, or Nothing when none match. Sports and countries are matched on the path segments
    ''' of the exchange's menu ("Horse Racing\GB\..."); win markets are the nodes flagged as such,
    ''' place markets are named "To Be Placed". Only markets starting today are kept when the
    ''' today-only setting is on, unless options is "A"; "T" keeps only markets after today.
    ''' </summary>
    Private Function findTreeMarkets(ByVal nodes As TreeNodeCollection, ByVal marketKey As String, ByVal options As String) As eventTreeNode()
        Dim found As New ArrayList
        collectTreeMarkets(nodes, marketKey, options, found)
        If found.Count = 0 Then Return Nothing
        Dim res(found.Count - 1) As eventTreeNode
        found.CopyTo(res)
        Return res
    End Function

    Private Sub collectTreeMarkets(ByVal nodes As TreeNodeCollection, ByVal marketKey As String, ByVal options As String, ByVal found As ArrayList)
        For Each n As TreeNode In nodes
            Dim e As eventTreeNode = TryCast(n, eventTreeNode)
            If Not IsNothing(e) AndAlso Not IsNothing(e.bfEvent) AndAlso Not IsNothing(e.bfEvent.startTime) Then
                If marketKeyMatches(e, marketKey) AndAlso startTimeIncluded(CDate(e.bfEvent.startTime), options) Then found.Add(e)
            End If
            If n.Nodes.Count > 0 Then collectTreeMarkets(n.Nodes, marketKey, options, found)
        Next
    End Sub

    Private Function startTimeIncluded(ByVal startTime As Date, ByVal options As String) As Boolean
        Dim endOfToday As New Date(Now.Year, Now.Month, Now.Day, 23, 59, 59)
        If options = "T" Then Return startTime > endOfToday
        If options = "A" Or My.Settings.quickPickOnlyToday = False Then Return True
        Return startTime.Date = Now.Date
    End Function

    ''' <summary>
    ''' Whether a market node is one of the markets a quick-pick key names.
    ''' </summary>
    Private Function marketKeyMatches(ByVal e As eventTreeNode, ByVal marketKey As String) As Boolean
        Dim path As String = "\" & e.path & "\"
        Dim txt As String = e.Text.ToUpper
        Dim isPlace As Boolean = InStr(txt, "TO BE PLACED") <> 0
        Dim hour As Integer = CDate(e.bfEvent.startTime).Hour
        Dim horse As Boolean = InStr(path, "\Horse Racing\") <> 0
        Dim dogs As Boolean = InStr(path, "\Greyhound Racing\") <> 0

        Select Case marketKey
            Case "UK WIN" : Return horse And InStr(path, "\GB\") <> 0 And e.bfEvent.isWinMarket
            Case "UK PLACE" : Return horse And InStr(path, "\GB\") <> 0 And isPlace
            Case "IRE WIN" : Return horse And InStr(path, "\IRE\") <> 0 And e.bfEvent.isWinMarket
            Case "IRE PLACE" : Return horse And InStr(path, "\IRE\") <> 0 And isPlace
            Case "US WIN" : Return horse And InStr(path, "\USA\") <> 0 And e.bfEvent.isWinMarket
            Case "US PLACE" : Return horse And InStr(path, "\USA\") <> 0 And isPlace
            Case "US 3 TBP" : Return horse And InStr(path, "\USA\") <> 0 And InStr(txt, "3 TBP") <> 0
            Case "US 2 TBP" : Return horse And InStr(path, "\USA\") <> 0 And InStr(txt, "2 TBP") <> 0
            Case "AUS WIN" : Return horse And InStr(path, "\AUS\") <> 0 And e.bfEvent.isWinMarket
            Case "AUS PLACE" : Return horse And InStr(path, "\AUS\") <> 0 And isPlace
            Case "AUS WIN GALLOPS" : Return horse And InStr(path, "\AUS\") <> 0 And e.bfEvent.isWinMarket And InStr(path.ToUpper, "HARNESS") = 0
            Case "AUS WIN HARNESS" : Return horse And InStr(path, "\AUS\") <> 0 And e.bfEvent.isWinMarket And InStr(path.ToUpper, "HARNESS") <> 0
            Case "AUS PLACE GALLOPS" : Return horse And InStr(path, "\AUS\") <> 0 And isPlace And InStr(path.ToUpper, "HARNESS") = 0
            Case "AUS PLACE HARNESS" : Return horse And InStr(path, "\AUS\") <> 0 And isPlace And InStr(path.ToUpper, "HARNESS") <> 0
            Case "NZL WIN" : Return horse And InStr(path, "\NZL\") <> 0 And e.bfEvent.isWinMarket
            Case "NZL PLACE" : Return horse And InStr(path, "\NZL\") <> 0 And isPlace
            Case "NZL WIN GALLOPS" : Return horse And InStr(path, "\NZL\") <> 0 And e.bfEvent.isWinMarket And InStr(path.ToUpper, "HARNESS") = 0
            Case "NZL WIN HARNESS" : Return horse And InStr(path, "\NZL\") <> 0 And e.bfEvent.isWinMarket And InStr(path.ToUpper, "HARNESS") <> 0
            Case "UAE WIN" : Return horse And InStr(path, "\UAE\") <> 0 And e.bfEvent.isWinMarket
            Case "UAE PLACE" : Return horse And InStr(path, "\UAE\") <> 0 And isPlace
            Case "FRA WIN" : Return horse And InStr(path, "\FRA\") <> 0 And e.bfEvent.isWinMarket
            Case "FRA PLACE" : Return horse And InStr(path, "\FRA\") <> 0 And isPlace
            Case "SWE WIN" : Return horse And InStr(path, "\SWE\") <> 0 And e.bfEvent.isWinMarket
            Case "SWE PLACE" : Return horse And InStr(path, "\SWE\") <> 0 And isPlace
            Case "SIN WIN" : Return horse And InStr(path, "\SIN\") <> 0 And e.bfEvent.isWinMarket
            Case "SIN PLACE" : Return horse And InStr(path, "\SIN\") <> 0 And isPlace
            Case "VIRTUAL RACING" : Return InStr(path.ToUpper, "VIRTUAL") <> 0 And e.bfEvent.isWinMarket
            Case "GREYHOUNDS WIN" : Return dogs And InStr(path, "\GB\") <> 0 And e.bfEvent.isWinMarket
            Case "GREYHOUNDS PLACE" : Return dogs And InStr(path, "\GB\") <> 0 And isPlace
            Case "GREYHOUNDS FC" : Return dogs And InStr(path, "\GB\") <> 0 And InStr(txt, "FORECAST") <> 0
            Case "GREYHOUNDS WIN BAGS" : Return dogs And InStr(path, "\GB\") <> 0 And e.bfEvent.isWinMarket And InStr(path.ToUpper, "BAGS") <> 0
            Case "GREYHOUNDS WIN MORNING" : Return dogs And InStr(path, "\GB\") <> 0 And e.bfEvent.isWinMarket And hour < 12
            Case "GREYHOUNDS WIN AFTERNOON" : Return dogs And InStr(path, "\GB\") <> 0 And e.bfEvent.isWinMarket And hour >= 12 And hour < 18
            Case "GREYHOUNDS WIN EVENING" : Return dogs And InStr(path, "\GB\") <> 0 And e.bfEvent.isWinMarket And hour >= 18
            Case "GREYHOUNDS WIN TELEVISED" : Return dogs And InStr(path, "\GB\") <> 0 And e.bfEvent.isWinMarket And InStr(path.ToUpper, "TV") <> 0
            Case "AUS GREYHOUNDS WIN" : Return dogs And InStr(path, "\AUS\") <> 0 And e.bfEvent.isWinMarket
            Case "AUS GREYHOUNDS PLACE" : Return dogs And InStr(path, "\AUS\") <> 0 And isPlace
            Case "NZ GREYHOUNDS WIN" : Return dogs And InStr(path, "\NZL\") <> 0 And e.bfEvent.isWinMarket
            Case "NZ GREYHOUNDS PLACE" : Return dogs And InStr(path, "\NZL\") <> 0 And isPlace
            Case "SOCCER" : Return InStr(path, "\Soccer\") <> 0 And e.bfEvent.eventName = "Match Odds" And e.bfEvent.inPlay
            Case "SOCCER CS" : Return InStr(path, "\Soccer\") <> 0 And e.bfEvent.eventName = "Correct Score" And e.bfEvent.inPlay
            Case "SOCCER OVER/UNDER 2.5" : Return InStr(path, "\Soccer\") <> 0 And e.bfEvent.eventName = "Over/Under 2.5 Goals" And e.bfEvent.inPlay
            Case "MLB BASEBALL" : Return InStr(path, "\Baseball\") <> 0 And InStr(path, "MLB") <> 0 And e.bfEvent.eventName = "Match Odds" And e.bfEvent.inPlay
            Case Else : Return False
        End Select
    End Function

    ''' <summary>
    ''' Sorts the quick-pick list by market start time, moving each market's auto-select details
    ''' (itemsList, kept index for index with the items) with it and keeping the selected market
    ''' selected. Re-entry while a sort runs is ignored.
    ''' </summary>
    Public Sub sortQuickPickList()
        If quickPickSorting Then Exit Sub
        quickPickSorting = True
        Try
            Dim n As Integer = quickPickList.Items.Count
            Dim order As New List(Of Integer)(Enumerable.Range(0, n))
            order.Sort(Function(a, b)
                           Dim c As Integer = quickPickStartTime(quickPickList.Items(a)).CompareTo(quickPickStartTime(quickPickList.Items(b)))
                           If c = 0 Then c = a.CompareTo(b)
                           Return c
                       End Function)
            Dim items(n - 1), details(n - 1) As Object
            For i = 0 To n - 1
                items(i) = quickPickList.Items(i)
                details(i) = quickPickList.itemsList(i)
            Next
            Dim oldSelec As Integer = quickPickList.selecIndex
            quickPickList.BeginUpdate()
            For i = 0 To n - 1
                quickPickList.Items(i) = items(order(i))
                quickPickList.itemsList(i) = details(order(i))
                If order(i) = oldSelec Then quickPickList.selecIndex = i
            Next
            quickPickList.EndUpdate()
        Catch ex As Exception
            logDiagnostic(Me, "sortQuickPickList:" & ex.ToString)
        Finally
            quickPickSorting = False
        End Try
    End Sub

    Private Function quickPickStartTime(ByVal itm As Object) As Date
        Dim nde As eventTreeNode = TryCast(itm, eventTreeNode)
        If Not IsNothing(nde) AndAlso Not IsNothing(nde.bfEvent) AndAlso Not IsNothing(nde.bfEvent.startTime) Then Return CDate(nde.bfEvent.startTime)
        Return Date.MaxValue
    End Function

#End Region

#Region "Prices"

    ''' <summary>
    ''' The odds of a price cell of the grid ("odds" &amp; vbLf &amp; "money available"); 0 for an
    ''' empty cell.
    ''' </summary>
    Public Function getOdds(ByVal cell As String) As Decimal
        Dim j As Integer = InStr(cell, vbLf)
        If j <> 0 Then Return getVal(Mid(cell, 1, j - 1))
        Return getVal(cell)
    End Function

    ''' <summary>
    ''' The odds a bet at this price cell is placed at: the cell's odds, read the same way as
    ''' getOdds.
    ''' </summary>
    Public Function getRealOdds(ByVal cell As String) As Decimal
        Return getOdds(cell)
    End Function

    ''' <summary>
    ''' The money available at a price cell: the line after the odds, without the currency
    ''' symbol or thousand separators; 0 when the cell has none.
    ''' </summary>
    Public Function getMoneyAvailable(ByVal cell As String) As Decimal
        Dim j As Integer = InStr(cell, vbLf)
        If j = 0 Then Return 0
        Dim m As String = removeThousandSeparator(Mid(cell, j + 1))
        If currencySymbol <> "" Then m = Replace(m, currencySymbol, "")
        Return getVal(Trim(m))
    End Function

    ''' <summary>
    ''' A colour halfway between the given one and white, for the shaded price cells.
    ''' </summary>
    Public Function lightenColor(ByVal col As Color) As Color
        Return Color.FromArgb(col.A, col.R + (255 - col.R) \ 2, col.G + (255 - col.G) \ 2, col.B + (255 - col.B) \ 2)
    End Function

    ''' <summary>
    ''' Best back and lay odds of a selection of the current market, from the first price cells of
    ''' its grid row; both stay 0 when the selection is not in the grid.
    ''' </summary>
    Public Sub getBestOddsBySelecId(ByVal selecId As Long, ByRef backOdds As Decimal, ByRef layOdds As Decimal)
        backOdds = 0
        layOdds = 0
        Try
            For Each r As DataRow In BetsData.Rows
                If r("SelectionId").ToString = selecId.ToString Then
                    backOdds = getOdds(r("Back Odds 1").ToString)
                    layOdds = getOdds(r("Lay Odds 1").ToString)
                    Exit For
                End If
            Next
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' The three best back and lay prices of a selection, as added to a bet's description:
    ''' "~b3|b2|b1|l1|l2|l3~"; "" when the market is not this tab's or the selection is unknown.
    ''' </summary>
    Public Function getAllBestOddsBySelecId(ByVal marketId As String, ByVal selecId As String) As String
        Try
            If marketId <> currentMarketId Then Return ""
            For Each r As DataRow In BetsData.Rows
                If r("SelectionId").ToString = selecId Then
                    Return "~" & getOdds(r("Back Odds 3").ToString) & "|" & getOdds(r("Back Odds 2").ToString) & "|" & getOdds(r("Back Odds 1").ToString) & "|" &
                        getOdds(r("Lay Odds 1").ToString) & "|" & getOdds(r("Lay Odds 2").ToString) & "|" & getOdds(r("Lay Odds 3").ToString) & "~"
                End If
            Next
        Catch ex As Exception
        End Try
        Return ""
    End Function

    ''' <summary>
    ''' Marks, for a grid row, which of its three back (or lay) prices hold an unmatched bet of
    ''' this tab: unmatched(i) is set for "Back Odds i+1" (or "Lay Odds i+1").
    ''' </summary>
    Public Sub getUnmatchedAt(ByVal r As Integer, ByVal side As String, ByRef unmatched() As Boolean)
        Try
            Dim selecId As String = BetsData.Rows(r)("SelectionId").ToString
            Dim betType As String = Mid(side, 1, 1)
            For i = 0 To 2
                unmatched(i) = False
                Dim odds As Decimal = getOdds(BetsData.Rows(r)(side & " Odds " & (i + 1).ToString).ToString)
                If odds = 0 Then Continue For
                For Each bm As DataRow In BetsManData.Rows
                    If bm(BetsManData.PrimaryKey(1).ColumnName).ToString = "U" AndAlso bm("SelectionId").ToString = selecId AndAlso
                        bm("Type").ToString = betType AndAlso getVal(bm("Odds").ToString) = odds Then
                        unmatched(i) = True
                        Exit For
                    End If
                Next
            Next
        Catch ex As Exception
        End Try
    End Sub

#End Region

#Region "Placing and cancelling bets"

    ''' <summary>
    ''' Places a back ("B") or lay ("L") bet on grid row r. Unless ignoreVerify is set, Ctrl is held
    ''' with its setting on, or bet verification is off, the bet goes to the verify popup first
    ''' and is placed from there. customFillKill, customTickOffset and customStopLoss take -1 for
    ''' the panel settings (fill-or-kill -2 for none); selectionId 0 takes the row's selection;
    ''' customBetPersistence -1 takes the keep-bet check boxes. Returns 0 when nothing was placed
    ''' here (refused, cancelled or handed to the popup), else 1 plus the in-play delay.
    ''' </summary>
    Public Function backLaySelection(ByVal desc As String, ByVal r As Integer, ByVal bidType As String, ByVal odds As String, ByVal stake As String,
                                     ByVal ignoreVerify As Boolean, ByVal spBet As Boolean, ByVal tickTrade As Boolean, ByVal closeTrade As Boolean, ByVal runInBackground As Boolean, ByVal silent As Boolean, ByVal ignoreMaxLiability As Boolean,
                                     ByVal customFillKill As Decimal, ByVal customTickOffset As Integer, ByVal customStopLoss As Integer, ByVal customTOPerc As Boolean, ByVal customAutoLevel As Boolean, ByVal customFillKillAPI As Boolean,
                                     ByVal mirrorBet As Boolean, ByVal customOffsetOdds As Decimal, ByVal customStopLossSliding As Boolean, ByVal customStopLossOdds As Decimal, ByVal customSLPerc As Boolean, ByVal customSLAutoLevel As Boolean,
                                     ByVal callBack As BetCallBack, ByVal cancelSelecId As String, ByVal customFillLiab As Boolean, ByVal token As String, ByVal selectionId As Integer,
                                     ByVal customCalcLiabAPI As Boolean, ByVal resubmitOnSuspended As Boolean, ByVal customBetPersistence As Integer, ByVal limitOdds As Boolean) As Integer
        Try
            If getVal(stake) = 0 Or getVal(odds) = 0 Then Return 0
            Dim ctrlDown As Boolean = My.Computer.Keyboard.CtrlKeyDown And My.Settings.ctrlKeyOverridesVerifyBet
            If Not ignoreVerify And verifyBetsCheckBox.Checked And Not ctrlDown Then
                Dim frm As New PlaceBetForm
                frm.currentTab = Me
                frm.selecId = r
                frm.betType = bidType
                frm.inPlay = marketInPlay
                frm.oddsInput.Value = getVal(odds)
                frm.stakeInput.Text = stake
                frm.setBetParams(r, desc, bidType, ignoreMaxLiability, closeTrade, tickTrade, selectionId, cancelSelecId, customTickOffset, customTOPerc, customAutoLevel, customOffsetOdds, customFillKill, customFillKillAPI, customStopLoss, customStopLossSliding, customSLPerc, customSLAutoLevel, customStopLossOdds, customFillLiab, silent, customBetPersistence, customCalcLiabAPI, callBack, token, resubmitOnSuspended, runInBackground, mirrorBet)
                frm.Show(MainForm)
                Return 0
            End If
            backLaySelectionVerified(r, desc, bidType, odds, stake, spBet, ignoreMaxLiability, closeTrade, tickTrade, selectionId, cancelSelecId, customTickOffset, customTOPerc, customAutoLevel, customOffsetOdds, customFillKill, customFillKillAPI, customStopLoss, customStopLossSliding, customSLPerc, customSLAutoLevel, customStopLossOdds, customFillLiab, silent, customBetPersistence, customCalcLiabAPI, False, limitOdds,
                                     keepInPlayCheckbox.Checked, keepTickOffsetInPlayCB.Checked, keepTickOffsetSPCB.Checked, spInPlayCheckBox.Checked, callBack, token, resubmitOnSuspended, runInBackground, mirrorBet)
            Return 1 + CInt(getVal(inPlayDelay))
        Catch ex As Exception
            logDiagnostic(Me, "backLaySelection:" & ex.ToString)
            Return 0
        End Try
    End Function

    ''' <summary>
    ''' The worst loss of the market if the bet were matched: the most negative of the positions
    ''' (the grid's "Liability" column, the profit if that selection wins) after the bet, as a
    ''' positive amount; 0 when no outcome loses. With the maximum liability per click, the positions
    ''' start at 0, so the bet's own worst loss counts. The bet's row is found by selecId when it is
    ''' not 0, else it is row r. An SP lay counts its stake as the liability.
    ''' </summary>
    Public Function getMaxLiability(ByVal r As Integer, ByVal bidType As String, ByVal odds As Decimal, ByVal stake As Decimal, ByVal spBet As Boolean, ByVal selecId As Long) As Decimal
        Try
            Dim betRow As Integer = r
            If selecId <> 0 Then
                For i = 0 To BetsData.Rows.Count - 1
                    If BetsData.Rows(i)("SelectionId").ToString = selecId.ToString Then
                        betRow = i
                        Exit For
                    End If
                Next
            End If
            Dim winAmount As Decimal = stake * (odds - 1)
            If spBet And bidType = "L" Then winAmount = stake
            Dim worst As Decimal = 0
            For i = 0 To BetsData.Rows.Count - 1
                Dim pos As Decimal = If(My.Settings.maxLiabilityPerClick, 0D, getVal(BetsData.Rows(i)("Liability").ToString))
                If bidType = "B" Then
                    If i = betRow Then pos += winAmount Else pos -= stake
                Else
                    If i = betRow Then pos -= winAmount Else pos += stake
                End If
                If pos < worst Then worst = pos
            Next
            Return -worst
        Catch ex As Exception
            Return 0
        End Try
    End Function

    ''' <summary>
    ''' Shows text on the main form's last-action line in the given colour, from any thread.
    ''' </summary>
    Public Sub setLastActionLabelText(ByVal t As String, ByVal col As Color)
        If MainForm.InvokeRequired Then
            MainForm.BeginInvoke(New setLastActionLabelTextDeleg(AddressOf setLastActionLabelText), t, col)
        Else
            updateActionLabel(t, col)
        End If
    End Sub

    ''' <summary>
    ''' Places several bets at once. Slot i of the arrays is one bet (market(i), subMarket(i) the
    ''' handicap, selec(i), selecName(i), betType(i) "B"/"L", betOdds(i), betStake(i)); a slot with
    ''' no selection or market is skipped. keepBets(i) 1 or 3 keeps the bet in play, 2 or 5
    ''' turns it to SP; fillKillAPI(i) asks the exchange to fill or kill it. The bets of each market
    ''' go in one request. With runInBackground the call returns Nothing at once and callBack gets
    ''' the results; otherwise the results are returned (and passed to callBack when one is given).
    ''' betPlacedMessage goes to the last-action line unless silent; recordBets keeps the new bet
    ''' refs in recordedBetRefs. The results hold one slot per bet placed, with keys(k) for bet k.
    ''' desc(k) is the reason in the transaction log of the k-th bet placed, counted from 0 (with
    ''' slot 0 empty, the bet of slot i has desc(i - 1)). Unless ignoreMaxLiability, bets whose
    ''' worst loss together passes the maximum liability are all refused, as a single bet is.
    ''' </summary>
    Public Function multiBet(ByVal desc() As String, ByVal market() As String, ByVal subMarket() As String, ByVal selec() As String, ByVal selecName() As String, ByVal betType() As String, ByVal betOdds() As String, ByVal betStake() As String,
                             ByVal tickOffSetOriginRef() As String, ByVal keepBets() As Byte, ByVal tickOffsets() As Integer, ByVal stopLosses() As Integer, ByVal stopLossOdds() As Decimal, ByVal fillKill() As Decimal, ByVal fillKillAPI() As Boolean, ByVal allowInPlay() As Boolean,
                             ByVal betPlacedMessage As String, ByVal recordBets As Boolean, ByVal stopLForm As StopLossBetsForm, ByVal keys() As String,
                             Optional ByVal runInBackground As Boolean = False, Optional ByVal silent As Boolean = False, Optional ByVal callBack As PlaceBets.multiBetCallBackDeleg = Nothing,
                             Optional ByVal ignoreMaxLiability As Boolean = False, Optional ByVal option1 As Boolean = False, Optional ByVal option2 As Boolean = False, Optional ByVal option3 As Boolean = False,
                             Optional ByVal option4 As Boolean = False, Optional ByVal option5 As Boolean = False, Optional ByVal option6 As Boolean = False, Optional ByVal option7 As Boolean = False, Optional ByVal state As Object = Nothing) As MultiBetResults
        If IsNothing(selec) Then Return Nothing
        Dim req As New MultiBetRequest With {.desc = desc, .market = market, .subMarket = subMarket, .selec = selec, .betType = betType, .betOdds = betOdds, .betStake = betStake,
            .keepBets = keepBets, .fillKillAPI = fillKillAPI, .selecName = selecName, .tickOffsets = tickOffsets, .stopLosses = stopLosses, .stopLossOdds = stopLossOdds, .fillKill = fillKill, .allowInPlay = allowInPlay, .betPlacedMessage = betPlacedMessage, .recordBets = recordBets, .keys = keys, .silent = silent, .callBack = callBack}
        If Not ignoreMaxLiability And maximumLiability <> 0 Then
            Dim maxLiability As Decimal = getMultiBetMaxLiability(req)
            If maxLiability > maximumLiability Then
                req.refused = True
                reportMaxLiabilityRefusal(maxLiability)
            End If
        End If
        refreshBetsActive = True
        If runInBackground Then
            Dim t As New Thread(Sub() placeMultiBetRequest(req))
            t.IsBackground = True
            t.Start()
            Return Nothing
        End If
        Return placeMultiBetRequest(req)
    End Function

    ''' <summary>
    ''' The bets of one multiBet call, handed to the thread that sends them.
    ''' </summary>
    Private Class MultiBetRequest
        Public desc(), market(), subMarket(), selec(), betType(), betOdds(), betStake(), keys() As String
        Public selecName() As String
        Public keepBets() As Byte
        Public fillKillAPI(), allowInPlay() As Boolean
        Public tickOffsets(), stopLosses() As Integer
        Public stopLossOdds(), fillKill() As Decimal
        Public betPlacedMessage As String
        Public recordBets, silent As Boolean
        Public callBack As PlaceBets.multiBetCallBackDeleg
        ''' <summary>
        ''' Refused for the maximum liability: nothing is placed.
        ''' </summary>
        Public refused As Boolean
    End Class

    ''' <summary>
    ''' The worst loss of a multi-bet if all its bets were matched: for each of its markets, the
    ''' most negative of the grid's positions (its "Liability" column) with the market's bets
    ''' applied together, as getMaxLiability does for one bet (per click, from positions of 0); the
    ''' largest over the markets.
    ''' </summary>
    Private Function getMultiBetMaxLiability(ByVal req As MultiBetRequest) As Decimal
        Dim result As Decimal = 0
        If IsNothing(req.market) Then Return 0
        For Each mkt As String In req.market.Distinct
            If String.IsNullOrEmpty(mkt) Then Continue For
            Dim worst As Decimal = 0
            For Each row As DataRow In BetsData.Rows
                If row("MarketId").ToString <> mkt Then Continue For
                Dim pos As Decimal = If(My.Settings.maxLiabilityPerClick, 0D, getVal(row("Liability").ToString))
                For i = 0 To req.selec.Length - 1
                    If String.IsNullOrEmpty(req.selec(i)) OrElse req.market(i) <> mkt Then Continue For
                    Dim stake As Decimal = getVal(req.betStake(i))
                    Dim winAmount As Decimal = stake * (getVal(req.betOdds(i)) - 1)
                    Dim own As Boolean = row("SelectionId").ToString = req.selec(i)
                    If req.betType(i) = "B" Then
                        pos += If(own, winAmount, -stake)
                    Else
                        pos += If(own, -winAmount, stake)
                    End If
                Next
                If pos < worst Then worst = pos
            Next
            result = Math.Max(result, -worst)
        Next
        Return result
    End Function

    ''' <summary>
    ''' The results hold one slot per bet in the order of the request's filled slots (callers
    ''' leave slot 0 of their arrays empty), with keys(k) the caller's key of bet k.
    ''' </summary>
    Private Function placeMultiBetRequest(ByVal req As MultiBetRequest) As MultiBetResults
        Dim n As Integer = req.selec.Length
        Dim res As New MultiBetResults
        res.tabIndex = thisTabIndex
        Dim betSlots As New List(Of Integer)
        For i = 0 To n - 1
            If String.IsNullOrEmpty(req.selec(i)) OrElse IsNothing(req.market) OrElse String.IsNullOrEmpty(req.market(i)) Then Continue For
            betSlots.Add(i)
        Next
        ReDim res.bets(betSlots.Count - 1)
        ReDim res.updateBets(betSlots.Count - 1)
        ReDim res.selecId(betSlots.Count - 1)
        ReDim res.key(betSlots.Count - 1)
        If req.refused Then
            res.errorCode = PlaceBetsErrorEnum.API_ERROR
            If Not IsNothing(req.callBack) Then req.callBack(res)
            Return res
        End If
        Try
            Dim markets As New List(Of String)
            Dim cancelAfterMatched As New List(Of Long)
            ' The first error of the replies: the request's, else that of a refused bet.
            Dim refusal As String = ""
            For k = 0 To betSlots.Count - 1
                Dim i As Integer = betSlots(k)
                If Not IsNothing(req.keys) AndAlso k < req.keys.Length Then res.key(k) = req.keys(k)
                res.selecId(k) = CInt(getVal(req.selec(i)))
                If Not markets.Contains(req.market(i)) Then markets.Add(req.market(i))
            Next
            Dim api As New BetfairAPI(False)
            For Each mkt As String In markets
                Dim slots As New List(Of Integer)
                Dim bets As New List(Of PlaceExchBets)
                For k = 0 To betSlots.Count - 1
                    Dim i As Integer = betSlots(k)
                    If req.market(i) <> mkt Then Continue For
                    Dim b As New PlaceExchBets
                    b.marketId = CInt(getVal(mkt))
                    b.selectionId = res.selecId(k)
                    If Not IsNothing(req.subMarket) AndAlso i < req.subMarket.Length Then b.handicap = CDbl(getVal(req.subMarket(i)))
                    If req.betType(i) = "B" Then b.betType = BetTypeEnum.B Else b.betType = BetTypeEnum.L
                    b.betCategoryType = BetCategoryTypeEnum.E
                    b.betPersistenceType = BetPersistenceTypeEnum.NONE
                    If Not IsNothing(req.keepBets) AndAlso i < req.keepBets.Length Then
                        Select Case req.keepBets(i)
                            Case 1, 3 : b.betPersistenceType = BetPersistenceTypeEnum.IP
                            Case 2, 5 : b.betPersistenceType = BetPersistenceTypeEnum.SP
                        End Select
                    End If
                    If marketInPlay And Not My.Settings.allowKeepBetsPlacedInPlay Then b.betPersistenceType = BetPersistenceTypeEnum.NONE
                    b.price = CDbl(getVal(req.betOdds(i)))
                    b.size = CDbl(Math.Round(getVal(req.betStake(i)), 2))
                    If Not IsNothing(req.fillKillAPI) AndAlso i < req.fillKillAPI.Length Then b.fillOrKill = req.fillKillAPI(i)
                    bets.Add(b)
                    slots.Add(k)
                Next
                Dim resp As PlaceBetsResp = api.placeBets(bets.ToArray, False, 0, ausMarket, Me, 30000)
                Dim t As New UpdateTransCount(resp, bets.ToArray, Me, slots.Select(Function(k) arrayItem(req.desc, k)).ToArray, CInt(api.responseTime))
                res.errorCode = resp.errorCode
                If resp.errorCode <> PlaceBetsErrorEnum.OK And refusal = "" Then refusal = resp.errorCode.ToString
                If Not IsNothing(resp.betResults) Then
                    For k = 0 To Math.Min(resp.betResults.Length, slots.Count) - 1
                        res.bets(slots(k)) = resp.betResults(k)
                        If resp.betResults(k).success Then
                            If req.recordBets Then
                                If IsNothing(recordedBetRefs) Then recordedBetRefs = New Collection
                                recordedBetRefs.Add(resp.betResults(k).betId.ToString)
                            End If
                            startBetFollowUp(req, betSlots(slots(k)), resp.betResults(k).betId)
                            If arrayItem(req.desc, slots(k)) Like "*, cancel after matched*" Then cancelAfterMatched.Add(resp.betResults(k).betId)
                        ElseIf refusal = "" Then
                            refusal = resp.betResults(k).resultCode.ToString
                        End If
                    Next
                End If
            Next
            If cancelAfterMatched.Count > 0 Then
                SyncLock refreshBetsObj.cancelAfterMatched
                    refreshBetsObj.cancelAfterMatched.Add(cancelAfterMatched)
                End SyncLock
            End If
            If Not req.silent And refusal <> "" Then
                setLastActionLabelText("Bets not placed: " & refusal, Color.Red)
            ElseIf Not req.silent And req.betPlacedMessage <> "" Then
                setLastActionLabelText(req.betPlacedMessage, Color.White)
            End If
        Catch ex As Exception
            logDiagnostic(Me, "multiBet:" & ex.ToString)
            If Not req.silent Then setLastActionLabelText("Bets not placed: " & ex.Message, Color.Red)
        End Try
        If Not IsNothing(req.callBack) Then req.callBack(res)
        Return res
    End Function

    ''' <summary>
    ''' What follows the placing of slot i of a multiBet: a tick offset and/or stop loss
    ''' (tickOffsets(i), stopLosses(i) ticks or stopLossOdds(i), with the panel's other offset and
    ''' stop-loss options) is handed to a TickOffset for the new bet; a fill-or-kill delay
    ''' fillKill(i) above 0, when the exchange's own fill-or-kill was not asked for, cancels what is
    ''' left unmatched after that many seconds.
    ''' </summary>
    Private Sub startBetFollowUp(ByVal req As MultiBetRequest, ByVal i As Integer, ByVal betId As Long)
        Dim offset As Integer = arrayItem(req.tickOffsets, i)
        Dim stopLoss As Integer = arrayItem(req.stopLosses, i)
        Dim stopLossOdds As Decimal = arrayItem(req.stopLossOdds, i)
        If offset <> 0 Or stopLoss <> 0 Or stopLossOdds <> 0 Then
            Dim keep As Byte = arrayItem(req.keepBets, i)
            Dim name As String = ""
            If Not IsNothing(req.selecName) AndAlso i < req.selecName.Length Then name = req.selecName(i)
            Dim t As New TickOffset(betId, CInt(getVal(req.selec(i))), name, req.betType(i), offset, 100, 100, tickOffsetDelay.Value, CInt(tickOffsetFillPerc.Value), calcTicksAsPercCB.Checked,
                                    keep, CBool(arrayItem(req.allowInPlay, i)), keep <> 0, 0D, AutoGreenCB.Checked, stopLoss, stopLossOptionsPanel.LevelLoss.Checked, stopLossOptionsPanel.Sliding.Checked,
                                    stopLossOptionsPanel.TicksAsPerc.Checked, stopLossOdds, stopLossOptionsPanel.ChaseIfUnmatched.Checked, stopLossOptionsPanel.ChaseDelay.Value, Me)
        End If
        Dim fk As Decimal = arrayItem(req.fillKill, i)
        If fk > 0 And Not CBool(arrayItem(req.fillKillAPI, i)) Then
            Dim th As New Thread(Sub()
                                     Thread.Sleep(CInt(fk * 1000))
                                     cancelBetByRef(betId.ToString, "Fill or kill after " & fk.ToString & " sec(s)", True, Nothing)
                                 End Sub)
            th.IsBackground = True
            th.Start()
        End If
    End Sub

    ''' <summary>
    ''' Item i of an optional array; the type's default when the array is Nothing or shorter.
    ''' </summary>
    Private Function arrayItem(Of T)(ByVal arr() As T, ByVal i As Integer) As T
        If IsNothing(arr) OrElse i >= arr.Length Then Return Nothing
        Return arr(i)
    End Function

    ''' <summary>
    ''' Lays every runner of the market (non-runners excepted) at the given odds and stake and
    ''' returns the description of the request. verify asks first; inPlay is the keep-bet code
    ''' passed to multiBet; fillKill -2 places no fill-or-kill, -1 the panel setting, else that
    ''' many seconds. Placed in the foreground, results gets multiBet's results (Nothing when
    ''' placing failed before them).
    ''' </summary>
    Public Function layField(ByVal odds As String, ByVal stake As String, ByVal verify As Boolean, ByVal inPlay As Byte, ByVal tickOffsetTicks As Integer, ByVal fillKill As Decimal, ByVal runInBackground As Boolean,
                             Optional ByRef results As MultiBetResults = Nothing) As String
        Dim desc As String = "Layed field @ odds " & odds & " for " & currencySymbol & stake
        Try
            If verify Then
                If MsgBox("Odds " & odds & ", stake " & currencySymbol & stake & ControlChars.Lf & "Place bets?", MsgBoxStyle.YesNo Or MsgBoxStyle.SystemModal, "Lay the field") <> MsgBoxResult.Yes Then Return ""
            End If
            Dim rows As New List(Of DataRow)
            For Each row As DataRow In BetsData.Rows
                If row("MarketId").ToString = currentMarketId And InStr(row("Selection").ToString, "(NR)") = 0 Then rows.Add(row)
            Next
            Dim n As Integer = rows.Count
            If n = 0 Then Return ""
            Dim reasons(n - 1), marketIds(n - 1), subMarkets(n - 1), selecIds(n - 1), names(n - 1), types(n - 1), oddsArr(n - 1), stakes(n - 1) As String
            Dim keep(n - 1) As Byte
            Dim offsets(n - 1) As Integer
            Dim fk(n - 1) As Decimal
            For i = 0 To n - 1
                reasons(i) = "Lay field"
                marketIds(i) = currentMarketId
                subMarkets(i) = rows(i)("SubMarket").ToString
                selecIds(i) = rows(i)("SelectionId").ToString
                names(i) = rows(i)("Selection").ToString
                types(i) = "L"
                oddsArr(i) = odds
                stakes(i) = stake
                keep(i) = inPlay
                offsets(i) = tickOffsetTicks
                If fillKill = -1 Then
                    If fillKillCheckBox.Checked Then fk(i) = fillKillDelay.Value Else fk(i) = -1
                ElseIf fillKill = -2 Then
                    fk(i) = -1
                Else
                    fk(i) = fillKill
                End If
            Next
            results = multiBet(reasons, marketIds, subMarkets, selecIds, names, types, oddsArr, stakes, Nothing, keep, offsets, Nothing, Nothing, fk, Nothing, Nothing, "Last action: " & desc, False, Nothing, Nothing, runInBackground)
        Catch ex As Exception
            logDiagnostic(Me, "layField:" & ex.ToString)
        End Try
        Return desc
    End Function

    ''' <summary>
    ''' Cancels this market's unmatched bets: all of them when selecId and betType are empty,
    ''' else only those of that selection and/or type ("B"/"L"). silent keeps the last-action
    ''' line unchanged; runInBackground sends the request on a worker thread.
    ''' </summary>
    Public Sub cancelUnmatched(ByVal silent As Boolean, ByVal selecId As String, ByVal betType As String, ByVal runInBackground As Boolean)
        Try
            RaiseEvent cancelUnmatchedInProgress(betType, selecId)
            Dim bets As New List(Of CancelBets)
            If selecId <> "" Or betType <> "" Then
                For Each bm As DataRow In BetsManData.Rows
                    If bm(BetsManData.PrimaryKey(1).ColumnName).ToString <> "U" Then Continue For
                    If bm("MarketId").ToString <> currentMarketId Then Continue For
                    If selecId <> "" AndAlso bm("SelectionId").ToString <> selecId Then Continue For
                    If betType <> "" AndAlso bm("Type").ToString <> betType Then Continue For
                    bets.Add(New CancelBets With {.betId = CLng(getVal(bm(BetsManData.PrimaryKey(0).ColumnName).ToString))})
                Next
                If bets.Count = 0 Then Exit Sub
            End If
            Dim work As ThreadStart = Sub()
                                          Try
                                              Dim api As New BetfairAPI(False)
                                              If bets.Count = 0 Then
                                                  api.cancelBetsByMarket(CInt(getVal(currentMarketId)), False, 0, ausMarket, Me, 30000)
                                              Else
                                                  api.cancelBets(bets.ToArray, currentMarketId, False, 0, ausMarket, 30000)
                                              End If
                                              If Not silent Then setLastActionLabelText("Last action: cancelled unmatched bets", Color.White)
                                          Catch ex As Exception
                                              logDiagnostic(Me, "cancelUnmatched:" & ex.ToString)
                                              If Not silent Then setLastActionLabelText("Cancel unmatched bets failed: " & ex.Message, Color.Red)
                                          End Try
                                          requestBetsRefresh()
                                      End Sub
            refreshBetsActive = True
            If runInBackground Then
                Dim t As New Thread(work)
                t.IsBackground = True
                t.Start()
            Else
                work()
            End If
        Catch ex As Exception
            logDiagnostic(Me, "cancelUnmatched:" & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Cancels the unmatched part of one bet of this market, giving reason in the diagnostic
    ''' log. Unless waitForResult is set the request runs on a worker thread; callBack runs once it
    ''' has been answered.
    ''' </summary>
    Public Sub cancelBetByRef(ByVal ref As String, ByVal reason As String, ByVal waitForResult As Boolean, ByVal callBack As Action)
        Dim work As ThreadStart = Sub()
                                      Try
                                          logDiagnostic(Me, "Cancel bet " & ref & ": " & reason)
                                          Dim api As New BetfairAPI(False)
                                          api.cancelBets(New CancelBets() {New CancelBets With {.betId = CLng(getVal(ref))}}, currentMarketId, False, 0, ausMarket, 30000)
                                      Catch ex As Exception
                                          logDiagnostic(Me, "cancelBetByRef " & ref & ":" & ex.ToString)
                                      End Try
                                      If Not IsNothing(callBack) Then callBack()
                                      requestBetsRefresh()
                                  End Sub
        If waitForResult Then
            work()
        Else
            Dim t As New Thread(work)
            t.IsBackground = True
            t.Start()
        End If
    End Sub

    ''' <summary>
    ''' Whether a bet of this market has no unmatched part left, from the bets manager data;
    ''' odds and avStake get its matched average odds and matched stake.
    ''' </summary>
    Public Function isFullyMatched(ByVal ref As String, ByRef odds As Decimal, ByRef avStake As Decimal) As Boolean
        Try
            Dim key() As Object = {ref, "F"}
            Dim m As DataRow = BetsManData.Rows.Find(key)
            If IsNothing(m) Then Return False
            odds = getVal(m("Odds").ToString)
            avStake = getVal(m("Stake").ToString)
            key(1) = "U"
            Return IsNothing(BetsManData.Rows.Find(key))
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Cancels the stop losses running on this market: those of one selection, or all of them
    ''' when selecId is empty.
    ''' </summary>
    Public Sub clearStopLoss(ByVal selecId As String)
        RaiseEvent stopLossCancelled(CInt(getVal(selecId)))
        If selecId = "" Then
            setLastActionLabelText("Last action: stop losses cancelled", Color.White)
        Else
            setLastActionLabelText("Last action: stop loss cancelled for selection " & selecId, Color.White)
        End If
    End Sub

    ''' <summary>
    ''' Colours the stop-loss cancel button while any stop loss of this tab is running.
    ''' </summary>
    Public Sub setStopLossButtonActive(ByVal active As Boolean)
        Try
            If active Then
                stopLossOptionsPanel.Cancel.BackColor = Color.Red
            Else
                stopLossOptionsPanel.Cancel.BackColor = SystemColors.Control
            End If
        Catch ex As Exception
        End Try
    End Sub

#End Region

#Region "Refresh and display"

    Private pricesRefreshRunning As Boolean
    Private betsRefreshRunning As Boolean

    ''' <summary>
    ''' Adds a time-stamped line to the tab's refresh log, which keeps the latest 200 lines. While
    ''' logRefreshCount is above 0 the line also goes to the diagnostic log, and the count drops
    ''' by one.
    ''' </summary>
    Public Sub refreshLogAdd(ByVal msg As String)
        Try
            If IsNothing(refreshLog) Then refreshLog = New ArrayList
            SyncLock refreshLog
                refreshLog.Add(Format(Now, "HH:mm:ss.fff") & " " & msg)
                If refreshLog.Count > 200 Then refreshLog.RemoveAt(0)
            End SyncLock
            If logRefreshCount > 0 Then
                logRefreshCount -= 1
                logDiagnostic(Me, "Refresh log: " & msg)
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Asks for this market's prices on a worker thread; a request still running makes this call
    ''' do nothing.
    ''' </summary>
    Public Sub requestRefresh()
        If IsNothing(refreshPricesObj) Or pricesRefreshRunning Then Exit Sub
        pricesRefreshRunning = True
        ThreadPool.QueueUserWorkItem(Sub()
                                         Try
                                             refreshPricesObj.requestRefreshWait()
                                             excelUpdate()
                                         Catch ex As Exception
                                             logDiagnostic(Me, "requestRefresh:" & ex.ToString)
                                         Finally
                                             pricesRefreshRunning = False
                                         End Try
                                     End Sub)
    End Sub

    ''' <summary>
    ''' Asks for this market's bets on a worker thread (also the handler of the order stream's
    ''' updates); a request still running makes this call do nothing.
    ''' </summary>
    Public Sub requestBetsRefresh()
        If IsNothing(refreshBetsObj) Or betsRefreshRunning Then Exit Sub
        betsRefreshRunning = True
        refreshBetsStartTime = Now
        ThreadPool.QueueUserWorkItem(Sub()
                                         Try
                                             refreshBetsObj.requestRefreshWait(currentMarketId, "")
                                         Catch ex As Exception
                                             logDiagnostic(Me, "requestBetsRefresh:" & ex.ToString)
                                         Finally
                                             betsRefreshRunning = False
                                         End Try
                                     End Sub)
    End Sub

    ''' <summary>
    ''' Sends the market to the linked Excel sheet, when there is one.
    ''' </summary>
    Public Sub excelUpdate()
        If excelSheet = "" Or IsNothing(xl) Then Exit Sub
        excelStartUpdateTime = Now
        lastExcelUpdateTime = Now
        xl.requestRefresh(False)
    End Sub

    ''' <summary>
    ''' Handler of the price stream: with Full stream on, a change to this market's prices is shown
    ''' on the UI thread (with it off the refresh timer polls the streamed prices).
    ''' </summary>
    Private Sub pricesStreamUpdated(ByVal marketId As Integer)
        If closing Or Not fullStreamingEnabled Or pricesStreamrefreshInProgress Or marketId.ToString <> currentMarketId Then Exit Sub
        pricesStreamrefreshInProgress = True
        Try
            BeginInvoke(New pricesStreamUpdatedMainThreadDeleg(AddressOf pricesStreamUpdatedMainThread), marketId)
        Catch ex As Exception
            pricesStreamrefreshInProgress = False
        End Try
    End Sub

    Private Sub pricesStreamUpdatedMainThread(ByVal marketId As Integer)
        Try
            refreshLogAdd("Prices stream update")
            requestRefresh()
        Finally
            pricesStreamrefreshInProgress = False
        End Try
    End Sub

    ''' <summary>
    ''' Handler of the tennis scores: the grid is redrawn so the new scores show.
    ''' </summary>
    Private Sub tennisScoresUpdated()
        refreshGridCellsOnUiThread()
    End Sub

    ''' <summary>
    ''' Handler of the race details (race status): the grid is redrawn so the new status shows.
    ''' </summary>
    Private Sub raceDetailsUpdated()
        refreshGridCellsOnUiThread()
    End Sub

    Private Sub refreshGridCellsOnUiThread()
        Try
            If closing Or IsNothing(gridInterface) Then Exit Sub
            If InvokeRequired Then
                BeginInvoke(New MethodInvoker(AddressOf refreshGridCellsOnUiThread))
            Else
                gridInterface.refreshCells()
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Handler of the cash-out monitor: takes this market's cash-out availability and level. A
    ''' change of availability is taken on the window's thread, unless the tab has closed by then.
    ''' </summary>
    Private Sub cashOutStatusChanged(ByVal marketId As String, ByVal cashoutActive As Boolean, ByVal cashoutLevel As Decimal, ByVal available As Boolean)
        If marketId <> currentMarketId Or closing Then Exit Sub
        If available <> cashoutAvailable AndAlso MainForm.InvokeRequired Then MainForm.Invoke(Sub() If Not IsDisposed Then cashOutStatusChanged(marketId, cashoutActive, cashoutLevel, available)) : Exit Sub
        cashoutAvailable = available
        If cashoutActive Then autoCashoutLevel = cashoutLevel Else autoCashoutLevel = 0
    End Sub

    ''' <summary>
    ''' Handler of the grid panel: a grid was added or removed, so the grids are laid out again.
    ''' </summary>
    Private Sub gridAddedOrRemoved(ByVal gridCount As Integer)
        resizeTableLayout()
    End Sub

    ''' <summary>
    ''' Handler of the quick-pick list: its markets changed.
    ''' </summary>
    Private Sub quickPickListContentChanged()
        updateQuickPickIndicators()
    End Sub

    ''' <summary>
    ''' Handler of throttleLimitChanged: the throttle box shows the limit in the settings.
    ''' </summary>
    Private Sub throttleChanged()
        Try
            If IsNothing(throttleUpDown) Then Exit Sub
            throttleUpDown.Value = Math.Max(throttleUpDown.Minimum, Math.Min(throttleUpDown.Maximum, CDec(My.Settings.throttleLimit)))
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Shows why the market is suspended on the ladder status label, in white on red; an empty
    ''' reason restores the label's colours.
    ''' </summary>
    Private Sub updateSuspendReason(ByVal reason As String)
        Try
            If IsNothing(ladderRaceStatusLabel) Then Exit Sub
            If ladderRaceStatusLabel.InvokeRequired Then
                ladderRaceStatusLabel.BeginInvoke(Sub() updateSuspendReason(reason))
                Exit Sub
            End If
            ladderRaceStatusLabel.Text = reason
            If reason <> "" Then
                If raceStatusLabelBackColorSave = Color.Empty Then
                    raceStatusLabelBackColorSave = ladderRaceStatusLabel.BackColor
                    raceStatusLabelForeColorSave = ladderRaceStatusLabel.ForeColor
                End If
                ladderRaceStatusLabel.BackColor = Color.Red
                ladderRaceStatusLabel.ForeColor = Color.White
            ElseIf raceStatusLabelBackColorSave <> Color.Empty Then
                ladderRaceStatusLabel.BackColor = raceStatusLabelBackColorSave
                ladderRaceStatusLabel.ForeColor = raceStatusLabelForeColorSave
                raceStatusLabelBackColorSave = Color.Empty
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' After the back ("B+"/"B-") or lay ("L+"/"L-") odds offset of row r changed: shows the price
    ''' the offset gives (the best price moved by backOddsOffset or layOddsOffset ticks) on the
    ''' last-action line and redraws the grid.
    ''' </summary>
    Private Sub displayOffsetPrices(ByVal r As Integer, ByVal direction As String)
        Try
            Dim isBack As Boolean = Mid(direction, 1, 1) = "B"
            Dim offset As Integer
            Dim odds As Decimal
            If isBack Then
                offset = CInt(getVal(BetsData.Rows(r).Item("backOddsOffset").ToString))
                odds = getOdds(BetsData.Rows(r)("Back Odds 1").ToString)
            Else
                offset = CInt(getVal(BetsData.Rows(r).Item("layOddsOffset").ToString))
                odds = getOdds(BetsData.Rows(r)("Lay Odds 1").ToString)
            End If
            If offset > 0 Then odds = addTicks(odds, offset, False)
            If offset < 0 Then odds = minusTicks(odds, -offset, False)
            setLastActionLabelText(String.Format("{0} {1} odds offset {2} ticks: {3}", BetsData.Rows(r)("Selection"), If(isBack, "back", "lay"), offset, odds), Color.White)
            If Not IsNothing(gridInterface) Then gridInterface.refreshCells()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Shows or hides the bets manager below the prices.
    ''' </summary>
    Public Sub toggleBetsManagerDisplayed()
        betsManagerDisplayed = Not betsManagerDisplayed
        Try
            If Not IsNothing(mainBetsManagerPanel) Then mainBetsManagerPanel.Visible = betsManagerDisplayed
            If Not IsNothing(betsManagerMasterPanel) Then betsManagerMasterPanel.Width = If(betsManagerDisplayed, 460, 25)
            If Not IsNothing(myBetsToolStripButton) Then myBetsToolStripButton.Checked = betsManagerDisplayed
        Catch ex As Exception
        End Try
        RaiseEvent betsManagerResized()
    End Sub

    ''' <summary>
    ''' Puts the bets manager in its master panel, beside the My bets tool strip: the market's
    ''' bets, matched and unmatched, with their refresh and cancel actions, above the new bets.
    ''' The controls are made once; each market moves the new bets back into place.
    ''' </summary>
    Private Sub createBetsManagerControls()
        If IsNothing(mainBetsManagerPanel) Then
            mainBetsManagerPanel = New Panel With {.Dock = DockStyle.Fill, .Visible = betsManagerDisplayed}
            refreshBetsButton = New MyButton With {.Text = "Refresh bets", .Width = 90, .Height = 24, .BackColor = Color.LightGray}
            cancelBetsButton = New MyButton With {.Text = "Cancel unmatched", .Width = 110, .Height = 24, .BackColor = Color.LightGray}
            filterUnmatchedBetsManager = New MyCheckBox With {.Text = "Unmatched only", .AutoSize = True}
            Dim actions As New FlowLayoutPanel With {.Dock = DockStyle.Top, .Height = 30}
            actions.Controls.AddRange({refreshBetsButton, cancelBetsButton, filterUnmatchedBetsManager})
            betsManGrid.Dock = DockStyle.Top
            betsManGrid.Height = 250
            betsManGrid.AllowUserToAddRows = False
            betsManGrid.ReadOnly = True
            betsManGrid.RowHeadersVisible = False
            betsManGrid.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
            For Each col As String In {"Status", "Selection", "BetType", "Odds", "Stake", "BetRef", "SelectionId", "MarketId", "Persistence"}
                betsManGrid.Columns(betsManGrid.Columns.Add(col, If(col = "BetType", "Type", col))).Visible = Array.IndexOf({"SelectionId", "MarketId", "Persistence"}, col) < 0
            Next
            mainBetsManagerPanel.Controls.AddRange({betsManGrid, actions})
        End If
        mainBetsManagerPanel.Controls.Add(betsManagerPanel)
        betsManagerPanel.BringToFront()
        betsManagerMasterPanel.Controls.Add(mainBetsManagerPanel)
    End Sub

    ''' <summary>
    ''' Shows BetsManData, as its view filters it, in the bets manager's grid, below the rows of
    ''' bets still being placed.
    ''' </summary>
    Public Sub showBetsManData()
        If IsNothing(betsManGrid) OrElse betsManGrid.Columns.Count = 0 Then Exit Sub
        For i As Integer = betsManGrid.Rows.Count - 1 To 0 Step -1
            If Not Equals(betsManGrid.Rows(i).Tag, BetsManagerGrid.pendingTag) Then betsManGrid.Rows.RemoveAt(i)
        Next
        For Each v As DataRowView In BetsManData.DefaultView
            Dim r As DataGridViewRow = betsManGrid.Rows(betsManGrid.Rows.Add())
            For Each c As DataGridViewColumn In betsManGrid.Columns
                Dim col As String = If(c.Name = "BetType", "Type", c.Name)
                If BetsManData.Columns.Contains(col) Then r.Cells(c.Index).Value = v(col)
            Next
        Next
    End Sub

    ''' <summary>
    ''' Shows or hides cross-matched prices in this tab and asks for prices again.
    ''' </summary>
    Public Sub toggleCrossMatching()
        isCrossMatched = Not isCrossMatched
        setLastActionLabelText("Cross matching " & If(isCrossMatched, "on", "off"), Color.White)
        requestRefresh()
        If Not IsNothing(gridInterface) Then gridInterface.refreshCells()
    End Sub

    ''' <summary>
    ''' Sets the refresh rate box (within its limits) and applies the new rate.
    ''' </summary>
    Public Sub setRefreshRate(ByVal rate As Double)
        refreshRate.Value = Math.Max(refreshRate.Minimum, Math.Min(refreshRate.Maximum, CDec(rate)))
        DoRefreshRateChange()
    End Sub

#End Region

#Region "Positions and green up"

    ''' <summary>
    ''' The what-if position of every row if one bet (type betType at odds for stake on row r)
    ''' were matched, shown in the FutureLevelProfit column; clear removes the what-if display.
    ''' </summary>
    Public Sub calcFuturePosition(ByVal r As Integer, ByVal betType As String, ByVal stake As Decimal, ByVal odds As Decimal, ByVal clear As Boolean)
        whatIf = Not clear
        showFuturePosition(New Integer() {r}, New String() {betType}, New Decimal() {stake}, New Decimal() {odds}, New Decimal() {0}, New Decimal() {0}, clear)
    End Sub

    ''' <summary>
    ''' Writes to each row the position (profit if that selection wins, from the Liability column)
    ''' that the bets given would leave: FutureLevelProfit for bets betTypes(k) at odds(k) for
    ''' stakes(k) on rows(k), AltFutureLevelProfit for the alternative bets at altOdds(k) for
    ''' altStakes(k), of the row's AltLevelProfitBetType. clear empties both columns.
    ''' </summary>
    Public Sub showFuturePosition(ByVal rows() As Integer, ByVal betTypes() As String, ByVal stakes() As Decimal, ByVal odds() As Decimal, ByVal altOdds() As Decimal, ByVal altStakes() As Decimal, ByVal clear As Boolean)
        Try
            Dim n As Integer = BetsData.Rows.Count
            Dim future(n - 1), altFuture(n - 1) As Decimal
            For i = 0 To n - 1
                future(i) = getVal(BetsData.Rows(i)("Liability").ToString)
                altFuture(i) = future(i)
            Next
            For k = 0 To rows.Length - 1
                addBetToPosition(future, rows(k), betTypes(k), stakes(k), odds(k))
                Dim altType As String = Mid(BetsData.Rows(rows(k))("AltLevelProfitBetType").ToString, 1, 1)
                If altType = "" Then altType = "L"
                addBetToPosition(altFuture, rows(k), altType, altStakes(k), altOdds(k))
            Next
            For i = 0 To n - 1
                If clear Then
                    BetsData.Rows(i)("FutureLevelProfit") = ""
                    BetsData.Rows(i)("AltFutureLevelProfit") = ""
                Else
                    BetsData.Rows(i)("FutureLevelProfit") = Format(future(i), "0.00")
                    BetsData.Rows(i)("AltFutureLevelProfit") = Format(altFuture(i), "0.00")
                End If
            Next
        Catch ex As Exception
            logDiagnostic(Me, "showFuturePosition:" & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Adds one bet to a set of positions: a back wins stake*(odds-1) on its row and loses the
    ''' stake on the others; a lay the other way round.
    ''' </summary>
    Private Sub addBetToPosition(ByVal pos() As Decimal, ByVal r As Integer, ByVal betType As String, ByVal stake As Decimal, ByVal odds As Decimal)
        If stake = 0 Or odds = 0 Then Exit Sub
        For i = 0 To pos.Length - 1
            If betType = "B" Then
                If i = r Then pos(i) += stake * (odds - 1) Else pos(i) -= stake
            Else
                If i = r Then pos(i) -= stake * (odds - 1) Else pos(i) += stake
            End If
        Next
    End Sub

    ''' <summary>
    ''' The largest liability in the ascending liabilities that is below the reference; the
    ''' reference itself when there is none.
    ''' </summary>
    Private Function getNextLowest(ByVal reference As Decimal, ByVal sortedLiabs() As Decimal) As Decimal
        Dim lower As Decimal = reference
        For Each l As Decimal In sortedLiabs
            If l < reference Then lower = l
        Next
        Return lower
    End Function

    ''' <summary>
    ''' Green-up of each selection on its own (markets with several winners, Asian markets, or a
    ''' green-up column shown): from this tab's matched bets on the selection, the profit if it
    ''' wins and if it loses, and the bet at the current price that makes both equal: a lay at the
    ''' best lay price when winning pays more, else a back at the best back price. The stake,
    ''' odds and type go to the row's LevelProfit columns.
    ''' </summary>
    Private Sub calcGreenUpIndividual()
        Try
            For i = 0 To BetsData.Rows.Count - 1
                Dim selecId As String = BetsData.Rows(i)("SelectionId").ToString
                Dim ifWin As Decimal = 0
                Dim ifLose As Decimal = 0
                For Each bm As DataRow In BetsManData.Rows
                    If bm(BetsManData.PrimaryKey(1).ColumnName).ToString <> "F" OrElse bm("SelectionId").ToString <> selecId Then Continue For
                    Dim s As Decimal = getVal(bm("Stake").ToString)
                    Dim o As Decimal = getVal(bm("Odds").ToString)
                    If bm("Type").ToString = "B" Then
                        ifWin += s * (o - 1)
                        ifLose -= s
                    Else
                        ifWin -= s * (o - 1)
                        ifLose += s
                    End If
                Next
                Dim diff As Decimal = ifWin - ifLose
                Dim price As Decimal
                If diff > 0 Then
                    price = getRealOdds(BetsData.Rows(i)("Lay Odds 1").ToString)
                    BetsData.Rows(i)("LevelProfitBetType") = "L"
                Else
                    price = getRealOdds(BetsData.Rows(i)("Back Odds 1").ToString)
                    BetsData.Rows(i)("LevelProfitBetType") = "B"
                End If
                If price <> 0 And diff <> 0 Then
                    BetsData.Rows(i)("LevelProfitStake") = RoundUp(Math.Abs(diff) / price, 2)
                    BetsData.Rows(i)("LevelProfitOdds") = price.ToString
                Else
                    BetsData.Rows(i)("LevelProfitStake") = "0"
                End If
            Next
        Catch ex As Exception
            logDiagnostic(Me, "calcGreenUpIndividual:" & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' A click on a custom (green-up) column: places the row's green-up bet, the alternative one
    ''' on a right click.
    ''' </summary>
    Private Sub processCustomColClick(ByVal r As Integer, ByVal colName As String, ByVal rightClick As Boolean)
        Dim prefix As String = If(rightClick, "AltLevelProfit", "LevelProfit")
        Dim betType As String = Mid(BetsData.Rows(r).Item(prefix & "BetType").ToString, 1, 1)
        Dim stake As Decimal = getVal(BetsData.Rows(r).Item(prefix & "Stake").ToString)
        If betType = "" Or stake < 0.01D Then Exit Sub
        backLaySelection("Custom column green up (" & colName & ")", r, betType, getVal(BetsData.Rows(r).Item(prefix & "Odds").ToString), Format(stake, "0.00"), False, False, False, True, True, False, True, -2D, -1, -1, False, False, False, False, 0D, False, 0D, False, False, Nothing, BetsData.Rows(r).Item("SelectionId").ToString, False, "", 0, False, False, -1, False)
    End Sub

#End Region

#Region "Markets"

    ''' <summary>
    ''' Opens a market of the tree in this tab: reads it from the exchange (or takes marketResp),
    ''' sets the tab's market fields, fills the table's rows, builds the grid or the ladders,
    ''' raises marketLoaded and has the price stream (a live market) and the cash-out monitor
    ''' subscribe to it. With clearCoupon the coupon's further markets are closed; without it a
    ''' tab that shows a market adds this one to its coupon (addCouponPage). Returns "" on
    ''' success, else the reason; "COM goMarket node not found" when there is no node.
    ''' </summary>
    Public Function goMarket(ByVal nde As eventTreeNode, ByVal clearCoupon As Boolean, ByVal autoSelected As Boolean, ByVal switchInterfaceOnCoupon As Boolean, ByVal marketResp As GetMarketResp) As String
        If IsNothing(nde) OrElse IsNothing(nde.bfEvent) Then Return "COM goMarket node not found"
        If InvokeRequired Then Return CStr(Invoke(New goMarketDeleg(AddressOf goMarket), nde, clearCoupon, autoSelected, switchInterfaceOnCoupon, marketResp))
        If Not clearCoupon And IsNothing(parentTabPage) And currentMarketId <> "" Then Return addCouponPage(nde, autoSelected, switchInterfaceOnCoupon, marketResp)
        last_clearCoupon = clearCoupon
        last_autoSelected = autoSelected
        last_switchInterfaceOnCoupon = switchInterfaceOnCoupon
        marketChanging = True
        marketLoading = True
        Try
            If IsNothing(marketResp) Then marketResp = New BetfairAPI(False).getMarket(nde.bfEvent.eventId, "", ausMarket, 30000)
            If IsNothing(marketResp) OrElse IsNothing(marketResp.market) Then Return "Market not found: " & marketResp?.errorCode.ToString
            If clearCoupon Then clearCouponPages()
            bfGetMarketResp = marketResp
            marketDetails = marketResp.market
            currentMarketNode = nde
            pendingMarketId = ""
            CashoutMonitor.unsubscribe(currentMarketId, Me)
            If currentMarketId <> marketDetails.marketId.ToString Then
                clearChartData()
                ' The stop losses of the market shown before go with their window.
                stopLBetsForm?.Dispose()
                stopLBetsForm = Nothing
            End If
            currentMarketId = marketDetails.marketId.ToString
            CashoutMonitor.subscribe(currentMarketId)
            currentMarket = nde.Text
            If Not IsNothing(nde.path) Then marketPath = nde.path
            numberOfWinners = CByte(marketDetails.numberOfWinners)
            bspMarket = marketDetails.bspMarket
            keepBetMarket = marketDetails.turnInPlay
            eventStart = marketDetails.marketTime
            hasSilks = marketDetails.hasSilks
            numberOfRunners = marketDetails.runners.Length
            marketSuspended = (marketDetails.marketStatus = MarketStatusEnum.SUSPENDED)
            marketClosed = (marketDetails.marketStatus = MarketStatusEnum.CLOSED)
            If Not IsNothing(BetsData) Then
                BetsData.Rows.Clear()
                For Each rn As Runner In marketDetails.runners
                    Dim row As DataRow = BetsData.NewRow
                    setColumnIfPresent(row, "MarketId", currentMarketId)
                    setColumnIfPresent(row, "MarketType", marketDetails.marketType.ToString)
                    setColumnIfPresent(row, "SelectionId", rn.selectionId.ToString)
                    setColumnIfPresent(row, "Selection", rn.name)
                    setColumnIfPresent(row, "SubMarket", rn.handicap.ToString)
                    setColumnIfPresent(row, "index", BetsData.Rows.Count)
                    setColumnIfPresent(row, "Reverse bet", False.ToString)
                    setColumnIfPresent(row, "Back Stake", If(My.Settings.defaultBackStake <> 0, My.Settings.defaultBackStake.ToString, ""))
                    setColumnIfPresent(row, "Lay Stake", If(My.Settings.defaultLayStake <> 0, My.Settings.defaultLayStake.ToString, ""))
                    BetsData.Rows.Add(row)
                Next
                gridLastTradedPrice = Nothing
            End If
            ReDim gridProfit(marketDetails.runners.Length - 1)
            ReDim gridLiability(marketDetails.runners.Length - 1)
            Text = nde.Text
            createGridControls(marketDetails.runners.Length)
            buildInterface()
            checkQuickPickList(currentMarketId)
            RaiseEvent marketLoaded()
            If Not IsNothing(marketLoadedFlag) Then marketLoadedFlag.Set()
            refreshBetsActive = True
            ' The market's bets as they stand, which the order stream only sends again on a change.
            requestBetsRefresh()
            If Not IsNothing(exchAPI.bfStream) And Not historicMarket Then exchAPI.bfStream.checkResubRequired()
            Return ""
        Catch ex As Exception
            logDiagnostic(Me, "goMarket:" & ex.ToString)
            Return ex.Message
        Finally
            marketChanging = False
            marketLoading = False
        End Try
    End Function

    ''' <summary>
    ''' Opens a further market of this tab's coupon in a page of TabControl2 (the grid interface
    ''' first, with switchInterfaceOnCoupon), whose grid joins this tab's grids as the next row.
    ''' A market that does not open leaves no page.
    ''' </summary>
    Private Function addCouponPage(ByVal nde As eventTreeNode, ByVal autoSelected As Boolean, ByVal switchInterfaceOnCoupon As Boolean, ByVal marketResp As GetMarketResp) As String
        If switchInterfaceOnCoupon And betfairInterfaceType = 1 Then switchInterfaceClicked(False)
        Dim page As New betfairTabPage(historicMarket, Me, TabControl2.TabCount + 1, 0)
        TabControl2.TabPages.Add(page)
        ' A handle of its own, so its refreshes show its prices on the window's thread.
        page.CreateHandle()
        Dim res As String = page.goMarket(nde, True, autoSelected, False, marketResp)
        If res = "" Then pricesPanelTableLayoutPanel.addGrid(page.gridInterface) Else page.closeMarket()
        Return res
    End Function

    ''' <summary>
    ''' Closes the further markets of this tab's coupon; the tab's own market is the selected row.
    ''' </summary>
    Private Sub clearCouponPages()
        While TabControl2.TabCount > 0
            CType(TabControl2.TabPages(0), betfairTabPage).closeMarket()
        End While
        selectedLayoutRow = 0
    End Sub

    ''' <summary>
    ''' Builds the market's view in the interface shown: the grid's columns and rows, sized
    ''' into the table layout, or one ladder a runner.
    ''' </summary>
    Private Sub buildInterface()
        If betfairInterfaceType = 1 Then
            createLadders()
        Else
            gridInterface.initGrid()
            resizeTableLayout()
        End If
    End Sub

    ''' <summary>
    ''' Fills the ladder interface with its buttons and one ladder a runner of the market, side by
    ''' side below them; each ladder follows the tab's prices.
    ''' </summary>
    Private Sub createLadders()
        If IsNothing(marketDetails) Then Exit Sub
        laddersBeingCreated = True
        ReDim ladderRunnerUpdated(marketDetails.runners.Length - 1)
        While laddersContainer.Panel1.Controls.Count > 0
            Dim old As Control = laddersContainer.Panel1.Controls(0)
            laddersContainer.Panel1.Controls.Remove(old)
            old.Dispose()
        End While
        laddersContainer.Panel2Collapsed = True
        laddersContainer.Panel1.AutoScroll = True
        Dim top As Integer = createLadderControls()
        Dim left As Integer = 0
        For i As Integer = 0 To marketDetails.runners.Length - 1
            Dim l As New myLadderGrid(Me, False)
            Dim lp As New LadderPanel(i, l, Me, i, laddersContainer.Panel1.ClientSize.Height - top, left, top, False, False)
            lp.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left
            l.parentPanel = lp
            laddersContainer.Panel1.Controls.Add(lp)
            left += lp.Width
        Next
        laddersBeingCreated = False
        For Each lp As LadderPanel In laddersContainer.Panel1.Controls.OfType(Of LadderPanel)
            lp.lGrid.centerLadder = True
            lp.lGrid.pricesUpdated(Me)
        Next
    End Sub

    ''' <summary>
    ''' Shows the prices RefreshPrices has just joined to BetsData: the grid redraws its cells,
    ''' the header the market's total matched, and the ladders and other listeners are told.
    ''' </summary>
    Public Sub pricesShown(ByVal marketMatched As Decimal)
        gridInterface.refreshCells()
        updateTotalMatched(marketMatched)
        RaiseEvent pricesDisplayUpdated(Me)
    End Sub

    ''' <summary>
    ''' The market's state as a prices refresh read it. On a refresh of the same market as the last
    ''' one, a market that suspends, one that turns in play, and the time secondsFromEventStartAlert
    ''' before the event's start each play their sound once; a newly shown market only sets where
    ''' it stands.
    ''' </summary>
    Public Sub marketStateRefreshed(ByVal decomp As DecompressedMarketPrices, ByVal sameMarket As Boolean)
        Dim startDue As Boolean = (eventStart - Now).TotalSeconds <= My.Settings.secondsFromEventStartAlert
        If sameMarket Then
            If decomp.marketSuspended And Not suspendPlayed Then playAlert("Market suspended", My.Settings.suspendSoundEnabled, My.Settings.suspendWAV)
            If decomp.marketInPlay And Not prevMarketInPlay Then playAlert("Market in play", My.Settings.marketInPlayWAVEnabled, My.Settings.marketInPlayWAV)
            If startDue And Not countDownWAVPlayed Then playAlert("Event start", My.Settings.eventStartSoundEnabled, My.Settings.eventStartWAV)
        End If
        suspendPlayed = decomp.marketSuspended
        prevMarketInPlay = decomp.marketInPlay
        countDownWAVPlayed = startDue
    End Sub

    ''' <summary>
    ''' Plays the sound of an alert that is enabled, while the tab's sound notifications are on
    ''' (the status bar's sound panel switches them); the diagnostic log says it played or why not.
    ''' </summary>
    Public Sub playAlert(ByVal alert As String, ByVal enabled As Boolean, ByVal wavFile As String)
        If Not enabled Then Exit Sub
        If soundNotificationsEnabled Then
            PlayWav(wavFile, Me, alert & " sound")
        Else
            logDiagnostic(Me, alert & " sound not played: the tab's sound notifications are off")
        End If
    End Sub

    Private Sub setColumnIfPresent(ByVal row As DataRow, ByVal col As String, ByVal v As Object)
        If row.Table.Columns.Contains(col) Then row(col) = v
    End Sub

    ''' <summary>
    ''' The node with its start time taken from the loaded market when the tree gave none.
    ''' </summary>
    Public Function checkStartTime(ByVal nde As eventTreeNode) As eventTreeNode
        If Not IsNothing(nde) AndAlso IsNothing(nde.bfEvent.startTime) AndAlso Not IsNothing(marketDetails) AndAlso marketDetails.marketId = nde.bfEvent.eventId Then
            nde.bfEvent.startTime = marketDetails.marketTime
        End If
        Return nde
    End Function

    ''' <summary>
    ''' With auto-select on, opens the next quick-pick market once it is selectMarketOffset
    ''' minutes or less from its start, after the current market is off when that is asked for.
    ''' </summary>
    Private Sub processSelectMarketTimerTick()
        Try
            If Not autoSelectMarkets Or quickPickList.Items.Count = 0 Then Exit Sub
            If waitUntilAfterActualOff And currentMarketId <> "" And Not marketInPlay And Not marketClosed Then Exit Sub
            If waitUntilAfterScheduledOff And currentMarketId <> "" And Now < eventStart Then Exit Sub
            For Each itm As Object In quickPickList.Items
                Dim nde As eventTreeNode = TryCast(itm, eventTreeNode)
                If IsNothing(nde) OrElse IsNothing(nde.bfEvent.startTime) Then Continue For
                Dim start As Date = CDate(nde.bfEvent.startTime)
                If start < Now Then Continue For
                If nde.bfEvent.eventId.ToString <> currentMarketId And (start - Now).TotalMinutes <= selectMarketOffset Then
                    goMarket(nde, True, True, False, Nothing)
                End If
                Exit For
            Next
        Catch ex As Exception
            logDiagnostic(Me, "processSelectMarketTimerTick:" & ex.ToString)
        End Try
    End Sub

    Private Sub selectMarketTimer_Tick(sender As Object, e As EventArgs) Handles selectMarketTimer.Tick
        processSelectMarketTimerTick()
    End Sub

    ''' <summary>
    ''' Shows the auto-select state in the quick-pick panel's caption and marks the current market
    ''' in the list.
    ''' </summary>
    Public Sub updateQuickPickIndicators()
        Try
            If Not IsNothing(quickPickPanel) Then
                If autoSelectMarkets Then
                    quickPickPanel.Text = String.Format("Quick Pick ({0}) - auto select {1} mins before off{2}", quickPickList.Items.Count, selectMarketOffset, If(waitUntilAfterActualOff, ", after actual off", ""))
                Else
                    quickPickPanel.Text = String.Format("Quick Pick ({0})", quickPickList.Items.Count)
                End If
            End If
            checkQuickPickList(currentMarketId)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Refreshes the market tree (refresh forces a new read of the markets); completed runs when
    ''' the request has been made.
    ''' </summary>
    Public Sub listMarkets(ByVal refresh As Boolean, ByVal completed As Action)
        MainForm.selectMarketTreeFrm.selectMarketTree.listMarkets(refresh)
        If Not IsNothing(completed) Then completed()
    End Sub

    ''' <summary>
    ''' Selects this tab's market in the market tree and scrolls it into view.
    ''' </summary>
    Public Sub positionMarketTree()
        Try
            If IsNothing(currentMarketNode) Then Exit Sub
            If Not IsNothing(currentMarketNode.TreeView) Then
                currentMarketNode.TreeView.SelectedNode = currentMarketNode
                currentMarketNode.EnsureVisible()
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Switches the tab between the grid (0) and ladder (1) interfaces. remoteRequest marks a call
    ''' from an automation client.
    ''' </summary>
    Public Sub switchInterfaceClicked(ByVal remoteRequest As Boolean)
        Try
            If betfairInterfaceType = 0 Then betfairInterfaceType = 1 Else betfairInterfaceType = 0
            If Not IsNothing(gridInterface) Then gridInterface.Visible = (betfairInterfaceType = 0)
            If Not IsNothing(laddersContainer) Then laddersContainer.Visible = (betfairInterfaceType = 1)
            ' The ladders and the prices panel share the space below the header; the one shown lies on top.
            If betfairInterfaceType = 1 Then laddersContainer.BringToFront() Else pricesPanel.BringToFront()
            If currentMarketId <> "" Then buildInterface()
            If remoteRequest Then logDiagnostic(Me, "Interface switched by remote request to " & betfairInterfaceType.ToString)
            requestRefresh()
        Catch ex As Exception
            logDiagnostic(Me, "switchInterfaceClicked:" & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Closes this tab: tells listeners, removes it from the main tab control (a market of a
    ''' coupon from its tab's TabControl2, the rows after it moving up one) and disposes it.
    ''' </summary>
    Public Sub closeMarket()
        closing = True
        RaiseEvent tabClosing()
        If IsNothing(parentTabPage) Then
            ' The tab control takes the focus off a page it removes by its old selected index, so
            ' the focus leaves the page first.
            If ContainsFocus Then MainForm.TabControl1.Focus()
            ' A neighbouring tab is selected before the selected one goes, or else the tab control
            ' keeps its index and the page then at that index stays blank; the only tab leaves none.
            With MainForm.TabControl1
                If .SelectedTab Is Me Then .SelectedIndex = If(.TabCount = 1, -1, If(.SelectedIndex = 0, 1, .SelectedIndex - 1))
            End With
            MainForm.TabControl1.TabPages.Remove(Me)
        Else
            With parentTabPage
                .TabControl2.TabPages.Remove(Me)
                For i As Integer = 0 To .TabControl2.TabCount - 1
                    CType(.TabControl2.TabPages(i), betfairTabPage).layoutRow = i + 1
                Next
                ' The selected row stays on its market, or on the row now in this one's place.
                Dim row As Integer = Math.Min(If(layoutRow < .selectedLayoutRow, .selectedLayoutRow - 1, .selectedLayoutRow), .TabControl2.TabCount)
                If row > 0 Then CType(.TabControl2.TabPages(row - 1), betfairTabPage).gridInterface.selectCouponMarket(False) Else .selectedLayoutRow = 0
            End With
        End If
        Dispose()
    End Sub

    ''' <summary>
    ''' Closes the tab's own market of its coupon: the next row's market takes its place, the rows
    ''' after it move up one, and the top row is the selected one.
    ''' </summary>
    Friend Sub closeCouponTopMarket()
        Dim nextRow As betfairTabPage = CType(TabControl2.TabPages(0), betfairTabPage)
        Dim nde As eventTreeNode = nextRow.currentMarketNode
        nextRow.closeMarket()
        CashoutMonitor.unsubscribe(currentMarketId, Me)
        currentMarketId = ""
        goMarket(nde, False, last_autoSelected, False, Nothing)
        ' The market's grid controls were built again with its own grid only; the rows follow it.
        For Each page As betfairTabPage In TabControl2.TabPages
            pricesPanelTableLayoutPanel.addGrid(page.gridInterface)
        Next
        resizeTableLayout()
    End Sub

    ''' <summary>
    ''' The name of a runner of the tab's market, or "" without one.
    ''' </summary>
    Friend Function runnerName(ByVal selecId As Integer) As String
        If IsNothing(marketDetails) OrElse IsNothing(marketDetails.runners) Then Return ""
        For Each r As Runner In marketDetails.runners
            If r.selectionId = selecId Then Return r.name
        Next
        Return ""
    End Function

#End Region

End Class
