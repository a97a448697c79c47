''' <summary>
''' Paints ladder grid cells by hand. Each Paint fills the cell with the settings back colour, may
''' draw a bar chart of recent moves at the row's price, and finishes with a border in the grid
''' colour. The row's price is formatted as "0.00" and looked up in the grid's priceHistory, which
''' is the same key form that updateHistory builds from PriceMovement entries. Each entry's offset
''' becomes an x position measured back from the cell's right edge. The level-profit cell also
''' writes its LevelProfitCellValue text, and any exception during painting is swallowed, so the
''' cell stays as far as it got.
''' </summary>
Public Class ladderLevelProfitColumn
    Inherits DataGridViewTextBoxCell

    ''' <summary>
    ''' Brushes are made once per cell object and recoloured from settings on every Paint, so a
    ''' settings change shows at the next repaint without creating new brushes.
    ''' </summary>
    Private backBr As New SolidBrush(My.Settings.ladderInterfaceBackColor)
    Private foreBr As New SolidBrush(My.Settings.ladderInterfaceForeColor)

    Protected Overrides Sub Paint(graphics As Graphics, clipBounds As Rectangle, cellBounds As Rectangle, rowIndex As Integer, cellState As DataGridViewElementStates, value As Object, formattedValue As Object, errorText As String, cellStyle As DataGridViewCellStyle, advancedBorderStyle As DataGridViewAdvancedBorderStyle, paintParts As DataGridViewPaintParts)
        Try
            Dim dgv As myLadderGrid = Me.DataGridView
            Dim formatString As New StringFormat()
            Dim ladderData As DataTable = DirectCast(Me.DataGridView, myLadderGrid).ladderData
            Dim tb As betfairTabPage = DirectCast(Me.DataGridView, myLadderGrid).tb
            ' The value comes from the grid's backing table by column name, not from the value
            ' argument. If that lookup or the cast fails, the Catch ends painting before anything
            ' is drawn.
            Dim val As LevelProfitCellValue = DirectCast(ladderData.Rows(rowIndex)(Me.DataGridView.Columns(Me.ColumnIndex).Name), LevelProfitCellValue)
            ' The line width setting also sets the bar spacing: each offset step moves one width
            ' to the left.
            Dim priceHistoryInterval As Integer = My.Settings.ladderLastPriceChartLineWidth
            backBr.Color = My.Settings.ladderInterfaceBackColor
            foreBr.Color = My.Settings.ladderInterfaceForeColor
            formatString.Alignment = StringAlignment.Center
            formatString.LineAlignment = StringAlignment.Center
            graphics.SmoothingMode = Drawing2D.SmoothingMode.HighSpeed
            graphics.PixelOffsetMode = Drawing2D.PixelOffsetMode.HighSpeed
            Dim textBrush As SolidBrush = foreBr
            ' A value of zero keeps the settings fore colour; only above zero is green and only
            ' below zero is red.
            If getVal(val.levelProfit) > 0 Then textBrush = Brushes.Green
            If getVal(val.levelProfit) < 0 Then textBrush = Brushes.Red
            graphics.FillRectangle(backBr, cellBounds)
            ' The chart needs both settings flags on and the grid's selecId present in the tab's
            ' priceMoves; otherwise only the background, text and border are drawn.
            If My.Settings.levelProfitChart And My.Settings.levelProfitChartInLevelProfit AndAlso tb.priceMoves.Contains(dgv.selecId) Then
                Dim penStandard, penUp, penDown As Pen
                Dim offset As Integer
                ' When level profit is enabled, pale pens are used so the centred text over the
                ' bars stays readable; otherwise full-strength colours are used.
                If My.Settings.ladderLevelProfitEnabled Then
                    penStandard = New Pen(Color.FromArgb(180, 180, 255), priceHistoryInterval)
                    penUp = New Pen(Color.FromArgb(180, 255, 180), priceHistoryInterval)
                    penDown = New Pen(Color.FromArgb(255, 180, 180), priceHistoryInterval)
                Else
                    penStandard = New Pen(Color.Black, priceHistoryInterval)
                    penUp = New Pen(Color.Green, priceHistoryInterval)
                    penDown = New Pen(Color.Red, priceHistoryInterval)
                End If
                Dim i, j As Integer
                ' The key must match updateHistory's "0.00" format, so a price of 1.5 becomes
                ' "1.50"; a key in any other form finds no entry and no bars are drawn.
                Dim priceCellValue As String = Format(ladderData.Rows(rowIndex).Item("price"), "0.00")
                If dgv.priceHistory.ContainsKey(priceCellValue) Then
                    Dim priceMoves As ArrayList = DirectCast(dgv.priceHistory(priceCellValue), ArrayList)
                    If priceMoves.Count <> 0 Then
                        For i = priceMoves.Count - 1 To 0 Step -1
                            j = priceMoves(i).offset
                            ' Example with Right 100 and width 3: j 0 gives x 97 and j 2 gives x
                            ' 91, so each step back in time sits one width further left.
                            offset = cellBounds.Right - j * priceHistoryInterval - priceHistoryInterval
                            ' The loop stops at the first bar whose x would fall left of Left +
                            ' width - 1.
                            If offset < cellBounds.Left + (priceHistoryInterval - 1) Then Exit For
                            graphics.DrawLine(penStandard, offset, cellBounds.Top + 1, offset, cellBounds.Bottom)
                            ' Direction 0 adds a 5-pixel penUp tick at the top. Any other
                            ' direction adds one at the bottom in penDown. Both ticks sit over the
                            ' full-height standard bar.
                            If priceMoves(i).direction = 0 Then
                                graphics.DrawLine(penUp, offset, cellBounds.Top + 1, offset, cellBounds.Top + 6)
                            Else
                                graphics.DrawLine(penDown, offset, cellBounds.Bottom - 1, offset, cellBounds.Bottom - 6)
                            End If
                        Next
                    End If
                End If
                penStandard.Dispose()
                penUp.Dispose()
                penDown.Dispose()
            End If
            ' An empty levelProfit draws no text. Otherwise getVal's number is written again to
            ' two decimals, centred both ways.
            If val.levelProfit <> "" Then graphics.DrawString(Format(getVal(val.levelProfit), "0.00"), dgv.Font, textBrush, cellBounds, formatString)
            formatString.Dispose()
            ' The border is drawn last so it sits over the background and the bars.
            Using borderPen As New Pen(Me.DataGridView.GridColor)
                graphics.DrawRectangle(borderPen, cellBounds)
            End Using
        Catch ex As Exception
        End Try
    End Sub

End Class

''' <summary>
''' Paints like the level-profit cell, with three differences: the chart depends only on selecId
''' being in the tab's priceMoves, it always uses the full-strength pens, and no text is written.
''' </summary>
Public Class ladderLastPriceMatchedChartColumn
    Inherits DataGridViewTextBoxCell

    Private backBr As New SolidBrush(My.Settings.ladderInterfaceBackColor)
    Private foreBr As New SolidBrush(My.Settings.ladderInterfaceForeColor)

    Protected Overrides Sub Paint(graphics As Graphics, clipBounds As Rectangle, cellBounds As Rectangle, rowIndex As Integer, cellState As DataGridViewElementStates, value As Object, formattedValue As Object, errorText As String, cellStyle As DataGridViewCellStyle, advancedBorderStyle As DataGridViewAdvancedBorderStyle, paintParts As DataGridViewPaintParts)
        Try
            Dim dgv As myLadderGrid = Me.DataGridView
            Dim formatString As New StringFormat()
            Dim ladderData As DataTable = DirectCast(Me.DataGridView, myLadderGrid).ladderData
            Dim tb As betfairTabPage = DirectCast(Me.DataGridView, myLadderGrid).tb
            Dim val As LevelProfitCellValue = DirectCast(ladderData.Rows(rowIndex)(Me.DataGridView.Columns(Me.ColumnIndex).Name), LevelProfitCellValue)
            Dim priceHistoryInterval As Integer = My.Settings.ladderLastPriceChartLineWidth
            backBr.Color = My.Settings.ladderInterfaceBackColor
            foreBr.Color = My.Settings.ladderInterfaceForeColor
            formatString.Alignment = StringAlignment.Center
            formatString.LineAlignment = StringAlignment.Center
            graphics.SmoothingMode = Drawing2D.SmoothingMode.HighSpeed
            graphics.PixelOffsetMode = Drawing2D.PixelOffsetMode.HighSpeed
            Dim textBrush As SolidBrush = foreBr
            If getVal(val.levelProfit) > 0 Then textBrush = Brushes.Green
            If getVal(val.levelProfit) < 0 Then textBrush = Brushes.Red
            graphics.FillRectangle(backBr, cellBounds)
            If tb.priceMoves.Contains(dgv.selecId) Then
                Dim penStandard As New Pen(Color.Black, priceHistoryInterval)
                Dim penUp As New Pen(Color.Green, priceHistoryInterval)
                Dim penDown As New Pen(Color.Red, priceHistoryInterval)
                Dim i, j, offset As Integer
                Dim priceCellValue As String = Format(ladderData.Rows(rowIndex).Item("price"), "0.00")
                If dgv.priceHistory.ContainsKey(priceCellValue) Then
                    Dim priceMoves As ArrayList = DirectCast(dgv.priceHistory(priceCellValue), ArrayList)
                    If priceMoves.Count <> 0 Then
                        For i = priceMoves.Count - 1 To 0 Step -1
                            j = priceMoves(i).offset
                            offset = cellBounds.Right - j * priceHistoryInterval - priceHistoryInterval
                            If offset < cellBounds.Left + (priceHistoryInterval - 1) Then Exit For
                            graphics.DrawLine(penStandard, offset, cellBounds.Top + 1, offset, cellBounds.Bottom)
                            If priceMoves(i).direction = 0 Then
                                graphics.DrawLine(penUp, offset, cellBounds.Top + 1, offset, cellBounds.Top + 6)
                            Else
                                graphics.DrawLine(penDown, offset, cellBounds.Bottom - 1, offset, cellBounds.Bottom - 6)
                            End If
                        Next
                    End If
                End If
                penStandard.Dispose()
                penUp.Dispose()
                penDown.Dispose()
            End If
            formatString.Dispose()
            Using borderPen As New Pen(Me.DataGridView.GridColor)
                graphics.DrawRectangle(borderPen, cellBounds)
            End Using
        Catch ex As Exception
        End Try
    End Sub

End Class
''' <summary>
''' Holds one price move. Direction 0 is drawn as an up tick and any other value as a down tick.
''' Offset is the slot counted back from the newest move, and it is set when updateHistory copies
''' the move.
''' </summary>
Public Class PriceMovement
    Public price As Decimal
    Public direction As Byte
    Public offset As Integer
    Public Sub New(price_ As Decimal, direction_ As Byte, offset_ As Integer)
        price = price_
        direction = direction_
        offset = offset_
    End Sub
End Class
''' <summary>
''' Holds a ladder cell's level-profit text; an empty string means Paint writes no number.
''' </summary>
Public Class LevelProfitCellValue
    Public levelProfit_ As String = ""
    Public Property levelProfit As String
        Get
            Return Me.levelProfit_
        End Get
        Set(value As String)
            ' The setter writes only when the new text differs, so the stored value ends up the
            ' same either way.
            If Me.levelProfit_ <> value Then Me.levelProfit_ = value
        End Set
    End Property
    Public priceMoves As New ArrayList
End Class
''' <summary>
''' A list of PriceMovement items, read as oldest first with the newest at the end, that keeps a
''' per-price index in history.
''' </summary>
Public Class priceMovesArrayList
    Inherits ArrayList
    ''' <summary>
    ''' Keys are prices as "0.00" strings. Each value is an ArrayList of new PriceMovement objects
    ''' that carry their computed offsets.
    ''' </summary>
    Public history As New Hashtable
    Public Sub updateHistory()
        ' The index is rebuilt from scratch on each call, so it reflects the list only as of the
        ' last call. An item that is not a PriceMovement makes DirectCast throw partway through
        ' the rebuild.
        history.Clear()
        Dim i, j As Integer
        j = 0
        ' j counts steps back from the last item across all prices, so the offsets in each price's
        ' list rise in the order they are added.
        For i = Me.Count - 1 To 0 Step -1
            Dim price As String = Format(DirectCast(Me(i), PriceMovement).price, "0.00")
            If Not history.ContainsKey(price) Then history.Add(price, New ArrayList)
            ' The last item in the list gets 0, the rightmost slot; moves at 1.50, 1.51, 1.50 give
            ' "1.50" -> offsets [0, 2] and "1.51" -> [1].
            DirectCast(history(price), ArrayList).Add(New PriceMovement(DirectCast(Me(i), PriceMovement).price, DirectCast(Me(i), PriceMovement).direction, j))
            j += 1
        Next
    End Sub
End Class
