''' <summary>
''' Price ladder of one runner. Its cells (CellClasses.vb, myLadderColumns.vb) read the ladder rows
''' from ladderData and the tab page from tb. parentPanel is the LadderPanel that shows it.
''' </summary>
Public Class myLadderGrid
    Inherits DataGridView

    Public tb As betfairTabPage
    Public ladderData As DataTable
    Public parentPanel As LadderPanel
    Public binaryMarket As Boolean
    ''' <summary>
    ''' True for a ladder of the ladder popup window.
    ''' </summary>
    Public popUpLadder As Boolean

    ''' <summary>
    ''' The runner shown: its selection id and its index in the market's runners.
    ''' </summary>
    Public selecId As Long
    Public selectionIndex As Integer

    Public lastPriceMatched As Decimal
    ''' <summary>
    ''' 0 when the last price matched moved up (or is the first), 1 when it moved down.
    ''' </summary>
    Public priceDirection As Byte
    ''' <summary>
    ''' Moves of the last price matched, keyed by price as "0.00": each an ArrayList of
    ''' PriceMovement whose offset counts the moves made since (0 is the latest).
    ''' </summary>
    Public priceHistory As New Hashtable
    Public best3BackPrices(2) As Decimal
    Public best3LayPrices(2) As Decimal

    ''' <summary>
    ''' Risk bands of the stake columns: back prices from backLowRisk to backSafe are shaded
    ''' safe, from backRisky to backHighRisk risky (lay bands mirror them). A zero backLowRisk or
    ''' layLowRisk turns the shading off.
    ''' </summary>
    Public backLowRisk, backSafe, backRisky, backHighRisk As Decimal
    Public layLowRisk, laySafe, layRisky, layHighRisk As Decimal

    ''' <summary>
    ''' Click highlights in progress, keyed by side letter, selectionIndex and price
    ''' ("B_2_3.5"), each the part of its time already elapsed, 0 to 1.
    ''' </summary>
    Public hiliteClickElapsedPC As New Hashtable
    Private hiliteClickEnds As New Hashtable
    Private hiliteClickStarts As New Hashtable
    Private WithEvents hiliteTimer As New Timer With {.Interval = 100}

    ''' <summary>
    ''' centerLadder centres the ladder on its prices at the next price update; with
    ''' ladderAutoCentre every update does.
    ''' </summary>
    Public centerLadder As Boolean
    Public ladderAutoCentre As Boolean = My.Settings.ladderAutoCentre

    ''' <summary>
    ''' Tick offset and stop loss marks shown on the ladder, price to the bet type of the bet
    ''' they belong to, from TickOffset's indicator events for this runner.
    ''' </summary>
    Private tickOffsetMarks As New Hashtable
    Private stopLossMarks As New Hashtable
    Private dragMark As String
    Private dragPrice As Decimal

    ''' <summary>
    ''' Raised by any ladder when a tick offset price is moved.
    ''' </summary>
    Public Shared Event tickOffsetChanged(ByVal offsetBetType As String, ByVal oldPrice As Decimal, ByVal newPrice As Decimal, ByVal marketId As Integer, ByVal selecId_ As Long)
    ''' <summary>
    ''' Raised by any ladder when a stop loss price is moved.
    ''' </summary>
    Public Shared Event stopLossChanged(ByVal offsetBetType As String, ByVal oldPrice As Decimal, ByVal newPrice As Decimal, ByVal marketId As Integer, ByVal selecId_ As Long)

    Public Sub New(ByVal tb_ As betfairTabPage, ByVal popUpLadder_ As Boolean)
        tb = tb_
        popUpLadder = popUpLadder_
        binaryMarket = tb.binaryMarket
        DoubleBuffered = True
        AutoGenerateColumns = False
        AllowUserToAddRows = False
        AllowUserToDeleteRows = False
        AllowUserToResizeRows = False
        AllowUserToResizeColumns = False
        Me.ReadOnly = True
        RowHeadersVisible = False
        ColumnHeadersVisible = False
        MultiSelect = False
        Me.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        GridColor = My.Settings.LadderGridColor
        Font = New Font(My.Settings.ladderFont, 8)
        RowTemplate.Height = Font.Height + 4
        BackgroundColor = My.Settings.ladderInterfaceBackColor

        ladderData = New DataTable
        ladderData.Columns.Add("levelProfit", GetType(Object))
        ladderData.Columns.Add("stopLossBack", GetType(Decimal))
        ladderData.Columns.Add("cbBack", GetType(Boolean))
        ladderData.Columns.Add("tickOffsetBack", GetType(Decimal))
        ladderData.Columns.Add("backStake", GetType(Decimal))
        ladderData.Columns.Add("backMoneyAvail", GetType(Decimal))
        ladderData.Columns.Add("price", GetType(Decimal))
        ladderData.Columns.Add("layMoneyAvail", GetType(Decimal))
        ladderData.Columns.Add("layStake", GetType(Decimal))
        ladderData.Columns.Add("tickOffsetLay", GetType(Decimal))
        ladderData.Columns.Add("cbLay", GetType(Boolean))
        ladderData.Columns.Add("stopLossLay", GetType(Decimal))
        ladderData.Columns.Add("totalTraded", GetType(String))

        ' Highest price first, one row per price of the market's ladder.
        Dim prices As New List(Of Decimal)
        Dim p As Decimal = If(binaryMarket, 0D, 1.01D)
        Dim top As Decimal = If(binaryMarket, 100D, 1000D)
        Do
            prices.Add(p)
            If p >= top Then Exit Do
            p = getNextOdds(p, binaryMarket, tb.asianMarket)
        Loop
        For i = prices.Count - 1 To 0 Step -1
            ladderData.Rows.Add(New LevelProfitCellValue, 0D, False, 0D, 0D, 0D, prices(i), 0D, 0D, 0D, False, 0D, "")
        Next

        addColumn("levelProfit", New ladderLevelProfitColumn, 50)
        addColumn("stopLossBack", New stopLossColumn, 5)
        addColumn("tickOffsetBack", New tickOffsetColumn, 5)
        addColumn("backStake", New ladderStakeColumn, 40)
        addColumn("backMoneyAvail", New ladderMoneyColumn, 50)
        addColumn("price", New ladderPriceColumn, 40)
        addColumn("layMoneyAvail", New ladderMoneyColumn, 50)
        addColumn("layStake", New ladderStakeColumn, 40)
        addColumn("tickOffsetLay", New tickOffsetColumn, 5)
        addColumn("stopLossLay", New stopLossColumn, 5)
        addColumn("totalTraded", New totalTradedColumn, 60)
        DataSource = ladderData
        Width = 0
        For Each c As DataGridViewColumn In Columns
            Width += c.Width
        Next
        Width += SystemInformation.VerticalScrollBarWidth + 2

        AddHandler TickOffset.tickOffsetIndicatorUpdated, AddressOf tickOffsetIndicatorUpdated
        AddHandler TickOffset.stopLossIndicatorUpdated, AddressOf stopLossIndicatorUpdated
        AddHandler tb.pricesDisplayUpdated, AddressOf pricesUpdated
    End Sub

    Private Sub addColumn(ByVal name As String, ByVal template As DataGridViewCell, ByVal width As Integer)
        Dim c As New DataGridViewColumn(template) With {.Name = name, .DataPropertyName = name, .Width = width, .SortMode = DataGridViewColumnSortMode.NotSortable}
        Columns.Add(c)
    End Sub

    Protected Overrides Sub Dispose(disposing As Boolean)
        RemoveHandler TickOffset.tickOffsetIndicatorUpdated, AddressOf tickOffsetIndicatorUpdated
        RemoveHandler TickOffset.stopLossIndicatorUpdated, AddressOf stopLossIndicatorUpdated
        RemoveHandler tb.pricesDisplayUpdated, AddressOf pricesUpdated
        If disposing Then hiliteTimer.Dispose()
        MyBase.Dispose(disposing)
    End Sub

    Protected Overrides Sub OnDataError(displayErrorDialogIfNoHandler As Boolean, e As DataGridViewDataErrorEventArgs)
        e.ThrowException = False
    End Sub

    ''' <summary>
    ''' Row of a price, or -1 when the price is not on the ladder.
    ''' </summary>
    Private Function priceRow(ByVal price As Decimal) As Integer
        For i = 0 To ladderData.Rows.Count - 1
            If CDec(ladderData.Rows(i)("price")) = price Then Return i
        Next
        Return -1
    End Function

#Region "prices"
    ''' <summary>
    ''' Takes this runner's prices, last price matched and traded volume from the tab's market
    ''' prices into the ladder, records a move of the last price matched and centres the ladder
    ''' when asked to.
    ''' </summary>
    Public Sub pricesUpdated(ByVal tb_ As betfairTabPage)
        Try
            If IsNothing(tb_.marketPricesDecomp) Then Exit Sub
            ' The cross-matched prices when both the setting and the tab's flag are on, as in the grid.
            Dim runners() As String = If(My.Settings.crossMatching And tb_.isCrossMatched, tb_.marketPricesDecomp.runnerInfoV, tb_.marketPricesDecomp.runnerInfo)
            If IsNothing(runners) Then Exit Sub
            Dim backPrices As New Hashtable, layPrices As New Hashtable
            Dim found As Boolean = False
            Dim lastPrice As Decimal, traded As Decimal
            For Each r1 As String In runners
                Dim r() As String = r1.Split("|")
                Dim sp() As String = r(0).Split("~")
                If Val(sp(0)) <> selecId Then Continue For
                found = True
                traded = getVal(sp(2))
                lastPrice = getVal(sp(3))
                ' Each level is odds~amount~tag~(spare); levels start every fourth field.
                If r.Length > 1 Then readLevels(r(1), backPrices)
                If r.Length > 2 Then readLevels(r(2), layPrices)
                Exit For
            Next
            If Not found Then Exit Sub
            ' The tab's Back field backs the runners whose ladders have shown their prices.
            If Not popUpLadder Then tb_.ladderRunnerUpdated(selectionIndex) = True

            Dim backs As List(Of Decimal) = sortedKeys(backPrices, True)
            Dim lays As List(Of Decimal) = sortedKeys(layPrices, False)
            For i = 0 To 2
                best3BackPrices(i) = If(i < backs.Count, backs(i), 0D)
                best3LayPrices(i) = If(i < lays.Count, lays(i), 0D)
            Next

            If lastPrice <> 0 And lastPrice <> lastPriceMatched Then recordPriceMove(lastPrice)

            Dim backBets As New Hashtable, layBets As New Hashtable
            Dim ifWins, ifLoses As Decimal
            Dim hasBets As Boolean = readBets(tb_, backBets, layBets, ifWins, ifLoses)

            For i = 0 To ladderData.Rows.Count - 1
                Dim row As DataRow = ladderData.Rows(i)
                Dim price As Decimal = row("price")
                Dim backBet As Decimal = If(backBets.ContainsKey(price), CDec(backBets(price)), 0D)
                Dim layBet As Decimal = If(layBets.ContainsKey(price), CDec(layBets(price)), 0D)
                If CDec(row("backStake")) <> backBet Then row("backStake") = backBet
                If CDec(row("layStake")) <> layBet Then row("layStake") = layBet
                ' The profit on every outcome once the runner's position is closed at this price.
                CType(row("levelProfit"), LevelProfitCellValue).levelProfit = If(hasBets And price > 0, Format(ifLoses + (ifWins - ifLoses) / price, "0.00"), "")
                Dim backAmt As Decimal = If(backPrices.ContainsKey(price), CDec(backPrices(price)), 0D)
                Dim layAmt As Decimal = If(layPrices.ContainsKey(price), CDec(layPrices(price)), 0D)
                If CDec(row("backMoneyAvail")) <> backAmt Then row("backMoneyAvail") = backAmt
                If CDec(row("layMoneyAvail")) <> layAmt Then row("layMoneyAvail") = layAmt
                Dim tickBack As Decimal = If(CStr(tickOffsetMarks(price)) = "L", 1D, 0D)
                Dim tickLay As Decimal = If(CStr(tickOffsetMarks(price)) = "B", 1D, 0D)
                If CDec(row("tickOffsetBack")) <> tickBack Then row("tickOffsetBack") = tickBack
                If CDec(row("tickOffsetLay")) <> tickLay Then row("tickOffsetLay") = tickLay
                Dim slBack As Decimal = If(CStr(stopLossMarks(price)) = "L", 1D, 0D)
                Dim slLay As Decimal = If(CStr(stopLossMarks(price)) = "B", 1D, 0D)
                If CDec(row("stopLossBack")) <> slBack Then row("stopLossBack") = slBack
                If CDec(row("stopLossLay")) <> slLay Then row("stopLossLay") = slLay
                If i < Rows.Count Then
                    CType(Rows(i).Cells("backMoneyAvail"), ladderMoneyColumn).bestOdds = backs.Contains(price) And backs.IndexOf(price) < 3
                    CType(Rows(i).Cells("backMoneyAvail"), ladderMoneyColumn).firstBestOdds = (price = best3BackPrices(0) And price <> 0)
                    CType(Rows(i).Cells("layMoneyAvail"), ladderMoneyColumn).bestOdds = lays.Contains(price) And lays.IndexOf(price) < 3
                    CType(Rows(i).Cells("layMoneyAvail"), ladderMoneyColumn).firstBestOdds = (price = best3LayPrices(0) And price <> 0)
                End If
            Next
            setTotalTraded(traded)

            If centerLadder Or ladderAutoCentre Then
                centerLadder = False
                centerPricesInLadder(0)
            End If
            Invalidate()
        Catch ex As Exception
            logDiagnostic(tb_, "Ladder price update error: " & ex.ToString, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' The runner's unmatched bets of the tab, their stakes summed by price for each side; what
    ''' its matched bets make if it wins and if it loses; and its profit if it wins over the
    ''' market's matched bets, shown above the ladder. False while it has no matched bets.
    ''' </summary>
    Private Function readBets(ByVal tb_ As betfairTabPage, ByVal backBets As Hashtable, ByVal layBets As Hashtable, ByRef ifWins As Decimal, ByRef ifLoses As Decimal) As Boolean
        For Each bet As DataRow In tb_.BetsManData.Rows
            If bet("Status").ToString <> "U" Or bet("SelectionId").ToString <> selecId.ToString Then Continue For
            Dim side As Hashtable = If(bet("Type").ToString = "B", backBets, layBets)
            Dim odds As Decimal = getVal(bet("Odds").ToString)
            side(odds) = If(side.ContainsKey(odds), CDec(side(odds)), 0D) + getVal(bet("Stake").ToString)
        Next
        If IsNothing(tb_.gridProfit) Then Return False
        For r = 0 To Math.Min(tb_.BetsData.Rows.Count, tb_.gridProfit.Length) - 1
            If tb_.BetsData.Rows(r)("SelectionId").ToString <> selecId.ToString Then Continue For
            ifWins = tb_.gridProfit(r)
            ifLoses = tb_.gridLiability(r)
            If Not IsNothing(parentPanel) Then parentPanel.showProfit(If(tb_.BetsData.Rows(r)("Liability").ToString = "", "", Format(getVal(tb_.BetsData.Rows(r)("Liability").ToString), "0.00")))
            Return ifWins <> 0 Or ifLoses <> 0
        Next
        Return False
    End Function

    Private Sub readLevels(ByVal levels As String, ByVal table As Hashtable)
        Dim f() As String = levels.Split("~")
        For k = 0 To f.Length - 2 Step 4
            Dim odds As Decimal = getVal(f(k))
            If odds <> 0 Then table(odds) = getVal(f(k + 1))
        Next
    End Sub

    ''' <summary>
    ''' The prices of a side, best first: highest back, lowest lay.
    ''' </summary>
    Private Function sortedKeys(ByVal table As Hashtable, ByVal descending As Boolean) As List(Of Decimal)
        Dim keys As New List(Of Decimal)
        For Each k As Decimal In table.Keys
            keys.Add(k)
        Next
        keys.Sort()
        If descending Then keys.Reverse()
        Return keys
    End Function

    ''' <summary>
    ''' The runner's traded volume goes on the row of its last price matched.
    ''' </summary>
    Private Sub setTotalTraded(ByVal traded As Decimal)
        For Each row As DataRow In ladderData.Rows
            Dim t As String = If(CDec(row("price")) = lastPriceMatched And traded <> 0, Format(traded, "0"), "")
            If CStr(row("totalTraded")) <> t Then row("totalTraded") = t
        Next
    End Sub

    Private Sub recordPriceMove(ByVal newPrice As Decimal)
        priceDirection = If(newPrice >= lastPriceMatched, CByte(0), CByte(1))
        lastPriceMatched = newPrice
        For Each moves As ArrayList In priceHistory.Values
            For Each m As PriceMovement In moves
                m.offset += 1
            Next
        Next
        Dim key As String = Format(newPrice, "0.00")
        If Not priceHistory.ContainsKey(key) Then priceHistory.Add(key, New ArrayList)
        DirectCast(priceHistory(key), ArrayList).Add(New PriceMovement(newPrice, priceDirection, 0))
    End Sub

    ''' <summary>
    ''' Scrolls the ladder so the middle of the best back and lay prices (or the last price
    ''' matched) sits in the middle of the view, moved by rowOffset rows.
    ''' </summary>
    Public Sub centerPricesInLadder(ByVal rowOffset As Integer)
        Dim centre As Decimal
        If best3BackPrices(0) <> 0 And best3LayPrices(0) <> 0 Then
            centre = getNearestOdds((best3BackPrices(0) + best3LayPrices(0)) / 2, 0, tb.asianMarket)
        ElseIf best3BackPrices(0) <> 0 Then
            centre = best3BackPrices(0)
        ElseIf best3LayPrices(0) <> 0 Then
            centre = best3LayPrices(0)
        Else
            centre = lastPriceMatched
        End If
        If centre = 0 Or RowCount = 0 Then Exit Sub
        Dim r As Integer = priceRow(centre)
        If r = -1 Then Exit Sub
        Dim visible As Integer = Math.Max(1, DisplayedRowCount(False))
        Dim first As Integer = Math.Max(0, Math.Min(RowCount - visible, r - visible \ 2 + rowOffset))
        ' Making a cell current scrolls it into view at the nearer edge, here and under Mono,
        ' whose FirstDisplayedScrollingRowIndex does not scroll: the last row of the wanted view
        ' when scrolling down, its first row when scrolling up.
        Dim edge As Integer = If(first > FirstDisplayedScrollingRowIndex, first + visible - 1, first)
        CurrentCell = Rows(Math.Min(RowCount - 1, edge)).Cells("price")
        FirstDisplayedScrollingRowIndex = first
        ClearSelection()
    End Sub
#End Region

#Region "click highlight"
    ''' <summary>
    ''' Highlights the stake cell of a bet just placed at odds; the highlight shrinks away over
    ''' delaySeconds (one timer tick when 0).
    ''' </summary>
    Public Sub hiliteClick(ByVal bidType As String, ByVal odds As Decimal, ByVal delaySeconds As Integer)
        ' The key is built from the ladder's own price value, as the stake cells build theirs.
        Dim r As Integer = priceRow(odds)
        If r <> -1 Then odds = ladderData.Rows(r)("price")
        Dim key As String = Mid(bidType, 1, 1).ToUpper & "_" & selectionIndex.ToString & "_" & getVal(odds)
        hiliteClickStarts(key) = Now
        hiliteClickEnds(key) = Now.AddSeconds(delaySeconds)
        hiliteClickElapsedPC(key) = 0.0
        hiliteTimer.Start()
        Invalidate()
    End Sub

    Private Sub hiliteTimer_Tick(sender As Object, e As EventArgs) Handles hiliteTimer.Tick
        For Each key As String In New ArrayList(hiliteClickElapsedPC.Keys)
            Dim started As Date = hiliteClickStarts(key)
            Dim ends As Date = hiliteClickEnds(key)
            If Now >= ends Then
                hiliteClickElapsedPC.Remove(key)
                hiliteClickStarts.Remove(key)
                hiliteClickEnds.Remove(key)
            Else
                hiliteClickElapsedPC(key) = (Now - started).TotalMilliseconds / (ends - started).TotalMilliseconds
            End If
        Next
        If hiliteClickElapsedPC.Count = 0 Then hiliteTimer.Stop()
        Invalidate()
    End Sub
#End Region

#Region "tick offset and stop loss marks"
    Private Sub tickOffsetIndicatorUpdated(ByVal selecId_ As Integer, ByVal marketId As Integer, ByVal odds As Decimal, ByVal stake As Decimal, ByVal betType As String)
        updateMark(tickOffsetMarks, selecId_, marketId, odds, stake, betType)
    End Sub

    Private Sub stopLossIndicatorUpdated(ByVal selecId_ As Integer, ByVal marketId As Integer, ByVal odds As Decimal, ByVal stake As Decimal, ByVal betType As String)
        updateMark(stopLossMarks, selecId_, marketId, odds, stake, betType)
    End Sub

    ''' <summary>
    ''' A stake of 0 removes the mark at odds; any other stake sets it.
    ''' </summary>
    Private Sub updateMark(ByVal marks As Hashtable, ByVal selecId_ As Integer, ByVal marketId As Integer, ByVal odds As Decimal, ByVal stake As Decimal, ByVal betType As String)
        If selecId_ <> selecId OrElse marketId <> Val(tb.currentMarketId) Then Exit Sub
        If stake = 0 Then marks.Remove(odds) Else marks(odds) = betType
        If InvokeRequired Then BeginInvoke(Sub() pricesUpdated(tb)) Else pricesUpdated(tb)
    End Sub

    ''' <summary>
    ''' A mark is moved by dragging it to another row of its column.
    ''' </summary>
    Protected Overrides Sub OnCellMouseDown(e As DataGridViewCellMouseEventArgs)
        MyBase.OnCellMouseDown(e)
        dragMark = Nothing
        If e.RowIndex < 0 Or e.ColumnIndex < 0 Then Exit Sub
        Dim col As String = Columns(e.ColumnIndex).Name
        If (col.StartsWith("tickOffset") Or col.StartsWith("stopLoss")) AndAlso CDec(ladderData.Rows(e.RowIndex)(col)) <> 0 Then
            dragMark = col
            dragPrice = ladderData.Rows(e.RowIndex)("price")
        End If
    End Sub

    ''' <summary>
    ''' A left click on a row of the back columns backs the runner at that row's price, on the lay
    ''' columns lays it, with the stake chosen on the ladder's panel or else the tab's stake.
    ''' </summary>
    Protected Overrides Sub OnCellMouseClick(e As DataGridViewCellMouseEventArgs)
        MyBase.OnCellMouseClick(e)
        If e.Button <> MouseButtons.Left Or e.RowIndex < 0 Or e.ColumnIndex < 0 Or IsNothing(parentPanel) Then Exit Sub
        Dim col As String = Columns(e.ColumnIndex).Name
        Dim odds As Decimal = ladderData.Rows(e.RowIndex)("price")
        ' Without a stake chosen on the panel, the runner's stake of the tab (its preset buttons) is used.
        If col = "backStake" Or col = "backMoneyAvail" Then
            Dim stake As Decimal = If(parentPanel.backStake <> 0, parentPanel.backStake, getVal(tb.BetsData.Rows(selectionIndex)("Back Stake").ToString))
            tb.backLaySelectionLadder(selecId.ToString, selectionIndex, "B", odds.ToString, stake.ToString, False, False, Nothing, lGrid:=Me)
        ElseIf col = "layStake" Or col = "layMoneyAvail" Then
            Dim stake As Decimal = If(parentPanel.layStake <> 0, parentPanel.layStake, getVal(tb.BetsData.Rows(selectionIndex)("Lay Stake").ToString))
            tb.backLaySelectionLadder(selecId.ToString, selectionIndex, "L", odds.ToString, stake.ToString, False, False, Nothing, lGrid:=Me)
        End If
    End Sub

    Protected Overrides Sub OnMouseUp(e As MouseEventArgs)
        MyBase.OnMouseUp(e)
        If IsNothing(dragMark) Then Exit Sub
        Dim hit As HitTestInfo = HitTest(e.X, e.Y)
        Dim col As String = dragMark
        dragMark = Nothing
        If hit.RowIndex < 0 Then Exit Sub
        Dim newPrice As Decimal = ladderData.Rows(hit.RowIndex)("price")
        If newPrice = dragPrice Then Exit Sub
        ' The mark stands on the side opposite its bet: the back column holds marks of lay bets.
        Dim offsetBetType As String = If(col.EndsWith("Back"), "B", "L")
        If col.StartsWith("tickOffset") Then
            RaiseEvent tickOffsetChanged(offsetBetType, dragPrice, newPrice, CInt(Val(tb.currentMarketId)), selecId)
        Else
            RaiseEvent stopLossChanged(offsetBetType, dragPrice, newPrice, CInt(Val(tb.currentMarketId)), selecId)
        End If
    End Sub
#End Region
End Class
