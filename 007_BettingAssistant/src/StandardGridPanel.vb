''' <summary>
''' Prices grid of a tab page with its header, stacked in GridPanel. h is the height the panel
''' asks for; GridPanel sets each panel's Height from it.
''' </summary>
Public Class StandardGridPanel
    Inherits Panel

    Public grid As StandardGrid
    Public h As Integer
    ''' <summary>
    ''' Strip above the grid with the market name and the TPD button.
    ''' </summary>
    Private headerPanel As Panel
    Private titleLabel As Label
    Public tpdButton As Button
    ''' <summary>
    ''' Shown in place of tpdButton while the TPD connection is being made.
    ''' </summary>
    Public tpdLoadingImage As PictureBox
    ''' <summary>
    ''' Box laid over a back or lay stake cell to type that runner's stake; Enter writes it to
    ''' BetsData, Escape or leaving the box drops it.
    ''' </summary>
    Public WithEvents editStakeBox As TextBox
    Private editStakeRow As Integer
    Private editStakeColumn As String
    Private tb As betfairTabPage
    ''' <summary>
    ''' Whether the header strip is shown; its Visible reads False while the tab is not on screen.
    ''' </summary>
    Private headerShown As Boolean = True

    Public Sub New(ByVal tb_ As betfairTabPage)
        MyBase.New()
        tb = tb_
        grid = New StandardGrid(tb)
        headerPanel = New Panel
        headerPanel.Dock = DockStyle.Top
        headerPanel.Height = 24
        titleLabel = New Label
        titleLabel.AutoSize = True
        titleLabel.Top = 5
        titleLabel.Left = 4
        tpdButton = New Button
        tpdButton.Text = "TPD"
        tpdButton.Width = 40
        tpdButton.Dock = DockStyle.Right
        tpdButton.Visible = False
        tpdLoadingImage = New PictureBox
        tpdLoadingImage.Width = 24
        tpdLoadingImage.Dock = DockStyle.Right
        tpdLoadingImage.SizeMode = PictureBoxSizeMode.Zoom
        tpdLoadingImage.Image = My.Resources.spinning_loading
        tpdLoadingImage.Visible = False
        headerPanel.Controls.Add(titleLabel)
        headerPanel.Controls.Add(tpdButton)
        headerPanel.Controls.Add(tpdLoadingImage)
        editStakeBox = New TextBox
        editStakeBox.Visible = False
        grid.Controls.Add(editStakeBox)
        grid.Dock = DockStyle.Fill
        Me.Controls.Add(grid)
        Me.Controls.Add(headerPanel)
        ' The padding leaves room for the border that marks the selected grid of a coupon.
        Me.Padding = New Padding(2)
    End Sub

    ''' <summary>
    ''' Builds the grid's columns and rows for the tab's current market and sizes the panel.
    ''' Silks, saddle cloth and stall draw columns are added only when silks are shown and the
    ''' market has them.
    ''' </summary>
    Public Sub initGrid()
        Dim scale As Single = MainForm.MyScale.Width
        editStakeBox.Visible = False
        grid.Columns.Clear()
        grid.BackgroundColor = My.Settings.gridInterfaceBackColor
        Using f As New Font(My.Settings.gridFontName, CSng(My.Settings.gridFontSize * 1.25))
            ' Two lines: the price and the money available, or the name and the jockey.
            grid.RowTemplate.Height = f.Height * 2 + 4
        End Using
        If Module1.showSilksPref And tb.hasSilks Then
            grid.addColumn("saddle cloth", "", New saddleClothCell, 30 * scale)
            grid.addColumn("silks", "", New silksCell, 40 * scale)
            grid.addColumn("stall draw", "", New stallDrawCell, 30 * scale)
        End If
        grid.addColumn("selection", "Selection", New selectionCell, 180 * scale)
        For i As Integer = 3 To 1 Step -1
            grid.addColumn("back odds " & i, If(i = 1, "Back", ""), New backOddsCell, 60 * scale).Tag = i
        Next
        For i As Integer = 1 To 3
            Dim col As DataGridViewColumn = grid.addColumn("lay odds " & i, If(i = 1, "Lay", ""), New layOddsCell, 60 * scale)
            col.Tag = i
            If i = 1 Then col.HeaderCell = New layOddsHeaderCell
        Next
        grid.addColumn("back stake", "Back stake", New backStakeCell, 60 * scale).Tag = "Back Stake"
        grid.addColumn("lay stake", "Lay stake", New layStakeCell, 60 * scale).Tag = "Lay Stake"
        grid.addColumn("profit", "Profit", New profitCell, 70 * scale)
        addCustomColumns(scale)
        grid.greenUpCustomColumnVisible = False
        titleLabel.Text = tb.currentMarket
        grid.refreshCells(Nothing)
        updateTPDButton()
        setSize()
    End Sub

    ''' <summary>
    ''' After its own columns, the grid shows those ticked in the Preferences' Display columns
    ''' list (Custom Columns) that it has cells for, in the list's order.
    ''' </summary>
    Private Sub addCustomColumns(ByVal scale As Single)
        If IsNothing(My.Settings.gridCustomColumns) Then Return
        For Each item As String In My.Settings.gridCustomColumns
            Select Case item
                Case "Dutch"
                    ' The dutch shown is that of the market's own ticks.
                    tb.calcDutch()
                    grid.addColumn("dutch", "Dutch", New dutchCell, 120 * scale)
                Case "Price History" : grid.addColumn("price history", "Price history", New priceHistoryCell, 120 * scale)
                Case "WOM" : grid.addColumn("wom", "WOM", New womCell, 60 * scale)
                Case "Inc/Dec Back Odds"
                    grid.addColumn("dec b odds", "", New decBackOddsCell, 20 * scale)
                    grid.addColumn("inc b odds", "", New incBackOddsCell, 20 * scale)
                Case "Inc/Dec Lay Odds"
                    grid.addColumn("dec l odds", "", New decLayOddsCell, 20 * scale)
                    grid.addColumn("inc l odds", "", New incLayOddsCell, 20 * scale)
                Case "Alt Back Stake" : grid.addColumn("alt back stake", "Alt back", New altBackStakeCell, 60 * scale)
                Case "Alt Lay Stake" : grid.addColumn("alt lay stake", "Alt lay", New altLayStakeCell, 60 * scale)
                Case "Lay @ 1000" : grid.addColumn("lay @ 1000", "Lay 1000", New lay1000Cell, 60 * scale)
                Case "Projected SP" : grid.addColumn("sp", "SP", New spCell, 60 * scale)
                Case "Level Profit" : grid.addColumn("level profit", "Level profit", New levelProfitCell, 80 * scale)
                Case "Reduction Factor" : grid.addColumn("reduction factor", "R.F.", New reductionFactorCell, 50 * scale)
                Case "Last Price Matched" : grid.addColumn("last price", "Last", New lastPriceCell, 60 * scale)
                Case "Average Price Matched" : grid.addColumn("average price", "Average", New avgLastPriceCell, 60 * scale)
                Case "Total Matched" : grid.addColumn("total matched", "Matched", New totalMatchedCell, 70 * scale)
                Case "Horse Notes (First Line)" : grid.addColumn("horse notes", "Notes", New horseNotesCell, 120 * scale)
            End Select
        Next
    End Sub

    ''' <summary>
    ''' Shows the TPD button only where a TPD key is set and the market is supported, green while
    ''' connected.
    ''' </summary>
    Public Sub updateTPDButton()
        tpdButton.Visible = My.Settings.TPDKey <> "" And tb.tpdSupported And Not tpdLoadingImage.Visible
        tpdButton.BackColor = If(tb.tpdConnected, Color.LimeGreen, Color.LightGray)
    End Sub

    Public Sub refreshCells()
        grid.refreshCells(Nothing)
    End Sub

    ''' <summary>
    ''' Height of the header (when shown), the column headers (when shown) and the visible rows.
    ''' </summary>
    Public Sub setSize()
        h = Padding.Vertical + grid.Rows.GetRowsHeight(DataGridViewElementStates.Visible)
        If headerShown Then h += headerPanel.Height
        If grid.ColumnHeadersVisible Then h += grid.ColumnHeadersHeight
        Me.Width = getWidth()
        Me.Height = h
    End Sub

    ''' <summary>
    ''' Width of the visible columns, summed column by column (Mono's GetColumnsWidth gives 0),
    ''' with the row headers when shown and the padding.
    ''' </summary>
    Public Function getWidth() As Integer
        Dim w As Integer = 0
        For Each col As DataGridViewColumn In grid.Columns
            If col.Visible Then w += col.Width
        Next
        Return Padding.Horizontal + w + If(grid.RowHeadersVisible, grid.RowHeadersWidth, 0)
    End Function

    Public Sub toggleColumnHeadersVisible()
        grid.ColumnHeadersVisible = Not grid.ColumnHeadersVisible
        setSize()
    End Sub

    ''' <summary>
    ''' Shows or hides this grid's header strip, in step with the tab's stake buttons header.
    ''' </summary>
    Public Property stakeButtonsVisible As Boolean
        Get
            Return headerShown
        End Get
        Set(value As Boolean)
            headerShown = value
            headerPanel.Visible = value
            setSize()
        End Set
    End Property

    ''' <summary>
    ''' Makes this grid the selected row of its coupon: row 0 is the top page's own grid, row n
    ''' the grid of TabControl2 page n - 1. With scrollIntoView the coupon scrolls to show it.
    ''' </summary>
    Public Sub selectCouponMarket(ByVal scrollIntoView As Boolean)
        Dim top As betfairTabPage = If(IsNothing(tb.parentTabPage), tb, tb.parentTabPage)
        top.selectedLayoutRow = If(IsNothing(tb.parentTabPage), 0, tb.layoutRow)
        If scrollIntoView Then top.pricesPanelTableLayoutPanel.scrollGridIntoView(top.selectedLayoutRow)
        For i As Integer = 0 To top.pricesPanelTableLayoutPanel.rowCount - 1
            top.pricesPanelTableLayoutPanel.getGridControl(i).Invalidate()
        Next
    End Sub

    ''' <summary>
    ''' True while this grid is the selected row of a coupon that has more than one grid.
    ''' </summary>
    Private ReadOnly Property isSelectedCouponMarket As Boolean
        Get
            If IsNothing(tb.parentTabPage) Then Return tb.TabControl2.TabCount > 0 And tb.selectedLayoutRow = 0
            Return tb.parentTabPage.selectedLayoutRow = tb.layoutRow
        End Get
    End Property

    Protected Overrides Sub OnPaint(e As PaintEventArgs)
        MyBase.OnPaint(e)
        Try
            If isSelectedCouponMarket Then
                Using p As New Pen(SystemColors.Highlight, 2)
                    e.Graphics.DrawRectangle(p, 1, 1, Width - 2, Height - 2)
                End Using
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Closes this row's market; on the top row of a coupon only the tab's own market goes.
    ''' </summary>
    Public Sub closeMarket()
        If IsNothing(tb.parentTabPage) And tb.TabControl2.TabCount > 0 Then tb.closeCouponTopMarket() Else tb.closeMarket()
    End Sub

    ''' <summary>
    ''' Lays editStakeBox over the stake cell of grid row gridRow for the BetsData column
    ''' dataColumn ("Back Stake" or "Lay Stake").
    ''' </summary>
    Public Sub editStake(ByVal gridRow As Integer, ByVal colIndex As Integer, ByVal dataColumn As String)
        editStakeRow = grid.dataRowOf(gridRow)
        editStakeColumn = dataColumn
        editStakeBox.Bounds = grid.GetCellDisplayRectangle(colIndex, gridRow, False)
        editStakeBox.Text = tb.BetsData.Rows(editStakeRow)(dataColumn).ToString
        editStakeBox.Visible = True
        editStakeBox.Focus()
        editStakeBox.SelectAll()
    End Sub

    ''' <summary>
    ''' Enter and Escape go to the box's KeyDown, not to the grid around it.
    ''' </summary>
    Private Sub editStakeBox_PreviewKeyDown(sender As Object, e As PreviewKeyDownEventArgs) Handles editStakeBox.PreviewKeyDown
        If e.KeyCode = Keys.Enter Or e.KeyCode = Keys.Escape Then e.IsInputKey = True
    End Sub

    Private Sub editStakeBox_KeyDown(sender As Object, e As KeyEventArgs) Handles editStakeBox.KeyDown
        If e.KeyCode = Keys.Enter Then
            tb.BetsData.Rows(editStakeRow)(editStakeColumn) = getVal(editStakeBox.Text).ToString
            editStakeBox.Visible = False
            grid.refreshCells(Nothing)
            tb.highlightGridPresetStakes()
            e.SuppressKeyPress = True
        ElseIf e.KeyCode = Keys.Escape Then
            editStakeBox.Visible = False
            e.SuppressKeyPress = True
        End If
    End Sub

    Private Sub editStakeBox_Leave(sender As Object, e As EventArgs) Handles editStakeBox.Leave
        editStakeBox.Visible = False
    End Sub
End Class

''' <summary>
''' Grid of the prices interface of a tab page; its cells (standardGrid.vb, StandardGrid.2.vb,
''' StandardGrid.3.vb, StandardGridVisualBasic.vb) read the tab page through tb. The grid holds no
''' values: each cell reads the tab's data in its updateDisplay and draws itself.
''' </summary>
Public Class StandardGrid
    Inherits DataGridView

    Public tb As betfairTabPage
    ''' <summary>
    ''' Pen every cell draws its border with.
    ''' </summary>
    Public gridLinePen As New Pen(Color.FromArgb(102, 102, 102))
    ''' <summary>
    ''' Rows whose back price is above the tab's hideSelecPrice, keyed by the grid row as text.
    ''' backOddsCell fills it during a full refreshCells, which empties it first.
    ''' </summary>
    Public hiddenRows As New Collection
    ''' <summary>
    ''' Runners hidden with the hide-selection hot key, as BetsData row text.
    ''' </summary>
    Private hiddenSelections As New List(Of String)
    ''' <summary>
    ''' Set while a custom column that shows green-up stakes is on the grid; calcGreenUp then
    ''' works per selection.
    ''' </summary>
    Public greenUpCustomColumnVisible As Boolean
    ''' <summary>
    ''' Set by a selection cell painted through a clip region that cut it off; the timer then
    ''' repaints the whole grid once.
    ''' </summary>
    Public invalidClipRegion As Boolean
    Private WithEvents fixClipRegionTimer As New System.Windows.Forms.Timer With {.Interval = 100}
    ''' <summary>
    ''' updateDisplay of each cell type, or Nothing for a type that has none.
    ''' </summary>
    Private Shared updaters As New Dictionary(Of Type, Reflection.MethodInfo)

    Public Sub New(ByVal tb_ As betfairTabPage)
        MyBase.New()
        tb = tb_
        AllowUserToAddRows = False
        AllowUserToDeleteRows = False
        AllowUserToResizeRows = False
        AllowUserToResizeColumns = False
        AllowUserToOrderColumns = False
        RowHeadersVisible = False
        [ReadOnly] = True
        MultiSelect = False
        ScrollBars = ScrollBars.None
        BorderStyle = BorderStyle.None
        ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.DisableResizing
        DoubleBuffered = True
    End Sub

    ''' <summary>
    ''' Adds a column whose cells are copies of cell, named as betfairTabPage.ClickPrices knows
    ''' it (for example "back odds 1").
    ''' </summary>
    Public Function addColumn(ByVal name As String, ByVal header As String, ByVal cell As DataGridViewCell, ByVal width As Single) As DataGridViewColumn
        Dim col As New DataGridViewColumn(cell)
        col.Name = name
        col.HeaderText = header
        col.Width = CInt(width)
        col.SortMode = DataGridViewColumnSortMode.NotSortable
        Columns.Add(col)
        Return col
    End Function

    ''' <summary>
    ''' BetsData row shown on grid row gridRow: the same row under sort order 0, otherwise the
    ''' sorted view's "index" column.
    ''' </summary>
    Public Function dataRowOf(ByVal gridRow As Integer) As Integer
        If tb.gridSortOrder.SelectedIndex = 0 Then Return gridRow
        Return CInt(Val(tb.BetsData.DefaultView(gridRow).Item("index").ToString))
    End Function

    Private Function gridRowOf(ByVal dataRow As Integer) As Integer
        If tb.gridSortOrder.SelectedIndex = 0 Then Return dataRow
        For i As Integer = 0 To tb.BetsData.DefaultView.Count - 1
            If CInt(Val(tb.BetsData.DefaultView(i).Item("index").ToString)) = dataRow Then Return i
        Next
        Return -1
    End Function

    ''' <summary>
    ''' Keeps one grid row per runner of BetsData. A new row's odds cells get their price column
    ''' from the column's Tag, which the cell copy does not carry.
    ''' </summary>
    Private Sub matchRowCount()
        If ColumnCount = 0 Or RowCount = tb.BetsData.Rows.Count Then Return
        Dim firstNew As Integer = RowCount
        RowCount = tb.BetsData.Rows.Count
        For r As Integer = firstNew To RowCount - 1
            For Each cell As DataGridViewCell In Rows(r).Cells
                If TypeOf cell Is backOddsCell Then DirectCast(cell, backOddsCell).oddsCol = CByte(Columns(cell.ColumnIndex).Tag)
                If TypeOf cell Is layOddsCell Then DirectCast(cell, layOddsCell).oddsCol = CByte(Columns(cell.ColumnIndex).Tag)
            Next
        Next
    End Sub

    ''' <summary>
    ''' Has every cell of the given grid rows (all rows for Nothing) and every column header read
    ''' the tab's data; a cell repaints itself only when what it shows has changed. A full pass
    ''' also shows or hides the rows by hiddenRows and the hide-selection hot key.
    ''' </summary>
    Public Sub refreshCells(ByVal rowIndexes As IEnumerable(Of Integer))
        If IsNothing(tb.BetsData) Then Return
        matchRowCount()
        Dim fullPass As Boolean = IsNothing(rowIndexes)
        If fullPass Then
            hiddenRows.Clear()
            rowIndexes = Enumerable.Range(0, RowCount)
        End If
        For Each col As DataGridViewColumn In Columns
            updateCell(col.HeaderCell, -1)
        Next
        For Each r As Integer In rowIndexes
            For Each cell As DataGridViewCell In Rows(r).Cells
                updateCell(cell, r)
            Next
        Next
        If fullPass Then
            Dim changed As Boolean = False
            For r As Integer = 0 To RowCount - 1
                Dim show As Boolean = Not (hiddenRows.Contains(r.ToString) Or hiddenSelections.Contains(dataRowOf(r).ToString))
                If Rows(r).Visible <> show Then
                    Rows(r).Visible = show
                    changed = True
                End If
            Next
            If changed Then
                If IsNothing(tb.parentTabPage) Then tb.resizeTableLayout() Else tb.parentTabPage.resizeTableLayout()
            End If
        End If
    End Sub

    Private Shared Sub updateCell(ByVal cell As Object, ByVal rowIndex As Integer)
        Dim m As Reflection.MethodInfo = Nothing
        SyncLock updaters
            If Not updaters.TryGetValue(cell.GetType, m) Then
                m = cell.GetType.GetMethod("updateDisplay")
                updaters(cell.GetType) = m
            End If
        End SyncLock
        If IsNothing(m) Then Return
        Dim p() As Reflection.ParameterInfo = m.GetParameters
        Dim args(p.Length - 1) As Object
        For i As Integer = 0 To p.Length - 1
            args(i) = If(i = 0, CObj(rowIndex), p(i).DefaultValue)
        Next
        Try
            m.Invoke(cell, args)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Flashes the clicked price cell of BetsData row r in column colName; inplayDel is the
    ''' in-play delay the flash lasts through.
    ''' </summary>
    Public Sub hiliteClick(ByVal colName As String, ByVal r As Integer, ByVal inplayDel As Integer)
        Dim gridRow As Integer = gridRowOf(r)
        If gridRow = -1 Or Not Columns.Contains(colName) Then Return
        Dim cell As DataGridViewCell = Rows(gridRow).Cells(colName)
        If TypeOf cell Is backOddsCell Then DirectCast(cell, backOddsCell).updateDisplay(gridRow, True, inplayDel)
        If TypeOf cell Is layOddsCell Then DirectCast(cell, layOddsCell).updateDisplay(gridRow, True, inplayDel)
    End Sub

    Public Sub hideSelection(ByVal row As String)
        If Not hiddenSelections.Contains(row) Then
            hiddenSelections.Add(row)
            refreshCells(Nothing)
        End If
    End Sub

    Public Sub unhideSelection(ByVal row As String)
        If hiddenSelections.Remove(row) Then refreshCells(Nothing)
    End Sub

    Public Sub startFixClipRegionTimer()
        fixClipRegionTimer.Stop()
        fixClipRegionTimer.Start()
    End Sub

    Private Sub fixClipRegionTimer_Tick(sender As Object, e As EventArgs) Handles fixClipRegionTimer.Tick
        fixClipRegionTimer.Stop()
        If invalidClipRegion Then
            invalidClipRegion = False
            Invalidate()
        End If
    End Sub

    ''' <summary>
    ''' A click selects this grid in its coupon, then goes to the tab: the selection name opens
    ''' its chart, a price places the bet, a stake cell opens the stake box, the dutch cell ticks
    ''' the runner, an odds step moves its offset, the level profit closes its position.
    ''' </summary>
    Protected Overrides Sub OnCellMouseClick(e As DataGridViewCellMouseEventArgs)
        MyBase.OnCellMouseClick(e)
        If e.RowIndex < 0 Or e.ColumnIndex < 0 Then Return
        Dim panel As StandardGridPanel = DirectCast(Parent, StandardGridPanel)
        panel.selectCouponMarket(False)
        Dim name As String = Columns(e.ColumnIndex).Name
        Dim rightClick As Boolean = e.Button = MouseButtons.Right
        If name = "selection" Then
            tb.selectionClick(dataRowOf(e.RowIndex), rightClick)
        ElseIf name = "back stake" Or name = "lay stake" Then
            panel.editStake(e.RowIndex, e.ColumnIndex, Columns(e.ColumnIndex).Tag)
        ElseIf name.StartsWith("back odds") Or name.StartsWith("lay odds") Or name.StartsWith("alt ") Or name = "lay @ 1000" Then
            tb.ClickPrices(name, dataRowOf(e.RowIndex), rightClick)
        ElseIf name = "dutch" Then
            tb.dutchClick(dataRowOf(e.RowIndex))
        ElseIf name.StartsWith("inc ") Or name.StartsWith("dec ") Then
            tb.IncDecOddsClick(dataRowOf(e.RowIndex), name)
        ElseIf name = "level profit" Then
            tb.TakeLevelProfit(dataRowOf(e.RowIndex), False)
        End If
    End Sub
End Class
