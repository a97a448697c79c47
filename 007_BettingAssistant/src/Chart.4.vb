Partial Public Class Chart
    ''' <summary>
    ''' Raised when the chart type changes; initialChartTypeSet is True for the type set when the
    ''' chart is first shown.
    ''' </summary>
    Public Event chartTypeChanged(ByVal chartType As Integer, ByVal initialChartTypeSet As Boolean)

    ''' <summary>
    ''' The selection chart window that shows this chart; its runner picker feeds the runner menu.
    ''' </summary>
    Public selecChart As SelectionChart

    Private tb As betfairTabPage
    Private inverseAxis_ As Boolean
    Private chartTypeSet As Boolean
    Private WithEvents timeScrollBar As HScrollBar
    Private WithEvents chartMenu As ContextMenuStrip
    Private runnerMenuItem As ToolStripMenuItem
    ''' <summary>
    ''' The exchange's own chart page (types 0 and 4). It is never shown: the image of its chart
    ''' is taken from it and drawn as this chart's background.
    ''' </summary>
    Private bfChartView As BetfairChartWebView
    Private bfChartImage As Image

    ''' <summary>
    ''' Names of the chart types, by type number, as the chart menu lists them.
    ''' </summary>
    Private Shared ReadOnly chartTypeNames() As String = {"Betfair Chart", "Last Price Matched", "Candlestick", "OHLC", "Betfair Chart With Volume", "Market Overview"}

    ''' <summary>
    ''' Line colours of the market overview, by selection index; they repeat after the last.
    ''' </summary>
    Private Shared ReadOnly overviewColours() As Color = {Color.Red, Color.Blue, Color.Green, Color.Orange, Color.Purple, Color.Brown,
        Color.DeepPink, Color.Teal, Color.Olive, Color.Navy, Color.DarkCyan, Color.Maroon, Color.SlateGray, Color.Goldenrod}

    Public Sub New(ByVal tb_ As betfairTabPage, ByVal showScrollBar_ As Boolean)
        PictureBox1 = New ChartPictureBox With {.Dock = DockStyle.Fill}
        timeScrollBar = New HScrollBar With {.Dock = DockStyle.Bottom, .Minimum = 0, .Maximum = 0, .Visible = showScrollBar_}
        Controls.Add(PictureBox1)
        Controls.Add(timeScrollBar)
        AddHandler PictureBox1.MouseMove, AddressOf PictureBox1_MouseMove
        AddHandler PictureBox1.Paint, AddressOf PictureBox1_Paint
        AddHandler BetfairChartWebView.chartImageRetrieved, AddressOf bfChartImageRetrieved
        candleInfoDisplayed = -1
        chartMenu = New ContextMenuStrip
        For i = 0 To chartTypeNames.Length - 1
            Dim itm As New ToolStripMenuItem(chartTypeNames(i)) With {.Tag = i}
            AddHandler itm.Click, AddressOf chartTypeMenuItem_Click
            chartMenu.Items.Add(itm)
        Next
        runnerMenuItem = New ToolStripMenuItem("Runner")
        chartMenu.Items.Add(New ToolStripSeparator)
        chartMenu.Items.Add(runnerMenuItem)
        tabPage = tb_
    End Sub

    Protected Overrides Sub Dispose(disposing As Boolean)
        RemoveHandler BetfairChartWebView.chartImageRetrieved, AddressOf bfChartImageRetrieved
        tabPage = Nothing
        If disposing And Not IsNothing(bfChartView) Then bfChartView.Dispose()
        MyBase.Dispose(disposing)
    End Sub

    ''' <summary>
    ''' The tab page whose price history is drawn, again each time the tab shows new prices.
    ''' </summary>
    Public Property tabPage As betfairTabPage
        Get
            Return tb
        End Get
        Set(value As betfairTabPage)
            If Not IsNothing(tb) Then RemoveHandler tb.pricesDisplayUpdated, AddressOf tabPricesShown
            tb = value
            If IsNothing(tb) Then priceHistory = Nothing Else priceHistory = tb.priceHistory
            If Not IsNothing(tb) Then AddHandler tb.pricesDisplayUpdated, AddressOf tabPricesShown
        End Set
    End Property

    Private Sub tabPricesShown(ByVal tb_ As betfairTabPage)
        If graphType = 0 Or graphType = 4 Or IsDisposed Then Exit Sub
        refreshChart(Nothing)
    End Sub

    ''' <summary>
    ''' Shows the exchange's chart as chance in percent instead of price.
    ''' </summary>
    Public Property inverseAxis As Boolean
        Get
            Return inverseAxis_
        End Get
        Set(value As Boolean)
            If value = inverseAxis_ Then Exit Property
            inverseAxis_ = value
            If Not IsNothing(bfChartView) Then bfChartView.setInverse(value)
        End Set
    End Property

    ''' <summary>
    ''' The chart type (0 to 5, see chartTypeNames). Every set raises chartTypeChanged.
    ''' </summary>
    Public Property setGraphType As Integer
        Get
            Return graphType
        End Get
        Set(value As Integer)
            graphType = value
            RaiseEvent chartTypeChanged(value, Not chartTypeSet)
            chartTypeSet = True
            PictureBox1.Invalidate()
        End Set
    End Property

    ''' <summary>
    ''' Index of the selection drawn in priceHistory.
    ''' </summary>
    Public Property setSelection As Integer
        Get
            Return idx
        End Get
        Set(value As Integer)
            idx = value
            candleInfoDisplayed = -1
            candleInfo = ""
            offset = 0
            bfChartImage = Nothing
            PictureBox1.Invalidate()
        End Set
    End Property

    ''' <summary>
    ''' The scroll bar that moves the chart back in time (offset price points).
    ''' </summary>
    Public Property showScrollBar As Boolean
        Get
            Return timeScrollBar.Visible
        End Get
        Set(value As Boolean)
            timeScrollBar.Visible = value
        End Set
    End Property

    Private Sub timeScrollBar_Scroll(sender As Object, e As ScrollEventArgs) Handles timeScrollBar.Scroll
        offset = timeScrollBar.Maximum - e.NewValue
        PictureBox1.Invalidate()
    End Sub

    Public Sub changeTimeScale(ByVal timeScale As String)
        If Not IsNothing(bfChartView) Then bfChartView.changeTimeScale(timeScale)
    End Sub

    ''' <summary>
    ''' Asks the exchange's chart page for the chart of the selection shown (types 0 and 4). With
    ''' forceReload the page is loaded again even for the same selection.
    ''' </summary>
    Public Sub updateBetfairChartBackground(ByVal forceReload As Boolean)
        If InvokeRequired Then
            BeginInvoke(Sub() updateBetfairChartBackground(forceReload))
            Exit Sub
        End If
        If IsNothing(selecChart) Or (graphType <> 0 And graphType <> 4) Then Exit Sub
        If IsNothing(bfChartView) Then
            bfChartView = New BetfairChartWebView With {.Visible = False, .Size = PictureBox1.Size}
            Controls.Add(bfChartView)
            bfChartView.setInverse(inverseAxis_)
        End If
        If forceReload Then bfChartView.currentSelecId = ""
        bfChartView.showChart(selecChart.selectionId.ToString, selecChart.currentMarketId.ToString)
    End Sub

    Private Sub bfChartImageRetrieved(ByVal marketId As String, ByVal selecId As String, ByVal chartImage As Image)
        If IsNothing(bfChartView) OrElse marketId <> bfChartView.currentMarketId OrElse selecId <> bfChartView.currentSelecId Then Exit Sub
        bfChartImage = New Bitmap(chartImage)
        PictureBox1.Invalidate()
    End Sub

    ''' <summary>
    ''' Takes the tab page's price history again and redraws.
    ''' </summary>
    Public Sub refreshChart(ByVal e As EventArgs)
        tabPage = tb
        PictureBox1.Invalidate()
    End Sub

    ''' <summary>
    ''' Fills the chart menu's runner list from the selection chart's runner picker.
    ''' </summary>
    Public Sub loadRunnerMenuItems()
        runnerMenuItem.DropDownItems.Clear()
        If IsNothing(selecChart) Then Exit Sub
        For i = 0 To selecChart.SelectionCombo.items.Count - 1
            Dim itm As New ToolStripMenuItem(CType(selecChart.SelectionCombo.items(i), SelectionComboItem).selecName) With {.Tag = i}
            AddHandler itm.Click, AddressOf runnerMenuItem_Click
            runnerMenuItem.DropDownItems.Add(itm)
        Next
    End Sub

    Public Sub showChartPopUpMenu(ByVal owner As Control, ByVal e As EventArgs)
        For Each itm As ToolStripItem In chartMenu.Items
            If TypeOf itm.Tag Is Integer Then CType(itm, ToolStripMenuItem).Checked = (CInt(itm.Tag) = graphType)
        Next
        For Each itm As ToolStripMenuItem In runnerMenuItem.DropDownItems
            itm.Checked = (CInt(itm.Tag) = idx)
        Next
        chartMenu.Show(owner, owner.PointToClient(Cursor.Position))
    End Sub

    Private Sub chartTypeMenuItem_Click(sender As Object, e As EventArgs)
        setGraphType = CInt(CType(sender, ToolStripMenuItem).Tag)
    End Sub

    Private Sub runnerMenuItem_Click(sender As Object, e As EventArgs)
        selecChart.SelectionCombo.SelectedIndex = CInt(CType(sender, ToolStripMenuItem).Tag)
    End Sub

    Private Sub PictureBox1_MouseUp(sender As Object, e As MouseEventArgs) Handles PictureBox1.MouseUp
        If e.Button = MouseButtons.Right Then showChartPopUpMenu(PictureBox1, e)
    End Sub

    ''' <summary>
    ''' Draws the exchange's chart image for types 0 and 4, otherwise the price history of the
    ''' selection: its last price matched line and axis, the candles' Bollinger bands for the
    ''' candle types, and the details box of the candle under the mouse.
    ''' </summary>
    Private Sub PictureBox1_Paint(sender As Object, e As PaintEventArgs)
        Try
            Dim g As Graphics = e.Graphics
            Dim area As Rectangle = PictureBox1.ClientRectangle
            g.Clear(BackColor)
            If graphType = 0 Or graphType = 4 Then
                If Not IsNothing(bfChartImage) Then g.DrawImage(bfChartImage, area)
                Exit Sub
            End If
            If IsNothing(priceHistory) OrElse idx > priceHistory.Length - 1 OrElse IsNothing(priceHistory(idx)) Then Exit Sub
            Dim history As ChartArrayList = priceHistory(idx)
            If history.Count - offset < 2 Then Exit Sub
            timeScrollBar.Maximum = history.Count - 2

            leftBorder = 45
            rightBorder = 45
            Dim last As Integer = history.Count - 1 - offset
            Dim firstTime As Date = CType(history(0), chartPrice).recordedTime
            Dim lastTime As Date = CType(history(last), chartPrice).recordedTime
            minPrice = Decimal.MaxValue
            maxPrice = 0
            For i = 0 To last
                Dim p As chartPrice = history(i)
                If p.price > 0 Then
                    minPrice = Math.Min(minPrice, p.price)
                    maxPrice = Math.Max(maxPrice, p.price)
                End If
            Next
            If maxPrice = 0 Then Exit Sub
            Dim seconds As Long = Math.Max(1, DateDiff(DateInterval.Second, firstTime, lastTime))
            Dim xFactor As Decimal = (area.Width - leftBorder - rightBorder - 10) / seconds
            Dim yFactor As Decimal = If(maxPrice = minPrice, 0, (area.Height - 20 - topBorder) / (maxPrice - minPrice))

            Dim pts As New List(Of PointF)
            For i = 0 To last
                Dim p As chartPrice = history(i)
                If p.price > 0 Then pts.Add(New PointF(area.Left + DateDiff(DateInterval.Second, firstTime, p.recordedTime) * xFactor + leftBorder + 5,
                                                      area.Bottom - (p.price - minPrice) * yFactor - 20))
            Next
            lastPriceDisplayed = CType(history(last), chartPrice).price
            drawAxis(g, area, xFactor, yFactor, firstTime, Math.Max(1, CInt(seconds / 5)), lastTime, maxPrice - minPrice, 0, My.Settings.chartAxisColour)
            If (graphType = 2 Or graphType = 3) And history.candles.Count > 1 Then drawBollingerBands(g, area, firstTime, xFactor, yFactor, 0)
            If pts.Count > 1 Then
                Using lastPricePen As New Pen(My.Settings.lastPriceMatchedColour)
                    g.DrawLines(lastPricePen, pts.ToArray)
                End Using
            End If
            If candleInfoDisplayed <> -1 And candleInfo <> "" Then
                g.FillRectangle(Brushes.LightYellow, candleInfoRect)
                g.DrawRectangle(Pens.Gray, candleInfoRect)
                Using candleInfoFont As New Font("Arial", 7)
                    g.DrawString(candleInfo, candleInfoFont, Brushes.Black, candleInfoRect)
                End Using
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Colour of the market overview's line and price marker for selection idx.
    ''' </summary>
    Private Function getOverviewSelecColour(ByVal idx As Integer) As Color
        Return overviewColours(idx Mod overviewColours.Length)
    End Function
End Class
