''' <summary>
''' These are custom DataGridView cells. Each one shows a single per-runner value from the owning
''' grid's tab page and draws it itself. In every class, updateDisplay turns the displayed row index
''' into a BetsData row index, stores the value in fields, and invalidates the cell only when the
''' value differs from the last update. Paint then draws from those stored fields and ignores the
''' value and formattedValue arguments, so a cell shows stale data until updateDisplay has run for
''' its row. Every Paint body sits in a Try with an empty Catch, so a drawing error leaves the cell
''' partly drawn instead of raising. Two classes also have a hilite flag that adds a red inner
''' border.
''' </summary>
Friend Class altLevelProfitCell
    Inherits DataGridViewTextBoxCell
    ''' <summary>
    ''' Set by updateDisplay. It decides whether Paint draws the second, smaller figure from profit2
    ''' under the main one.
    ''' </summary>
    Private showIndividualProfit As Boolean
    ''' <summary>
    ''' Raw text of the AltFutureLevelProfit column. An empty string makes Paint skip both figures.
    ''' </summary>
    Private profit1 As String
    ''' <summary>
    ''' Numeric form of profit1, produced by getVal. Its sign picks the black or red brush.
    ''' </summary>
    Private profit As Decimal
    ''' <summary>
    ''' Raw text of AltLevelProfitClosed when individual profit is shown, otherwise always reset to
    ''' "".
    ''' </summary>
    Private profit2 As String
    ''' <summary>
    ''' lastProfit1 and lastProfit2 hold the texts from the previous update for change detection.
    ''' They start as Nothing, and VB string comparison treats Nothing as "". A first update that
    ''' reads empty text therefore does not invalidate.
    ''' </summary>
    Private lastProfit1 As String
    Private lastProfit2 As String
    Private hilite_ As Boolean
    ''' <summary>
    ''' The setter returns early when the value is unchanged, so repeated assignments cause no
    ''' repaint. A real change invalidates the cell so Paint adds or removes the red border.
    ''' </summary>
    Public Property hilite() As Boolean
        Get
            Return hilite_
        End Get
        Set(ByVal value As Boolean)
            If hilite_ = value Then Return
            hilite_ = value
            Me.DataGridView.InvalidateCell(Me)
        End Set
    End Property
    Public Sub updateDisplay(ByVal rowIndex As Integer)
        Dim tb As betfairTabPage = DirectCast(Me.DataGridView, StandardGrid).tb
        Dim actualRowIndex As Integer
        ' Index 0 of the sort combo means grid rows line up with BetsData rows. Otherwise the
        ' sorted DefaultView row carries the underlying row number in its "index" column. For
        ' example, if display row 0 has index "5", data row 5 is read. Val returns 0 for empty or
        ' non-numeric text, which maps to row 0.
        If tb.gridSortOrder.SelectedIndex = 0 Then
            actualRowIndex = rowIndex
        Else
            actualRowIndex = CInt(Val(tb.BetsData.DefaultView(rowIndex)("index").ToString))
        End If
        ' The parentheses make this (prevRow = -1 Or setting) And one winner And not Asian. For
        ' example, with prevRow -1, one winner and a non-Asian market, it is True whatever the
        ' setting is. With two winners it is always False. VB's Or and And evaluate both sides.
        showIndividualProfit = (tb.prevRow = -1 Or My.Settings.gridIndividualLevelProfit) And tb.numberOfWinners = 1 And Not tb.asianMarket
        ' Clearing this on every update makes the change test below compare against "" while
        ' individual profit is hidden. Switching the mode off therefore still triggers a repaint
        ' if a closed figure was shown before.
        profit2 = ""
        profit1 = tb.BetsData.Rows(actualRowIndex)("AltFutureLevelProfit").ToString
        profit = getVal(profit1)
        ' The closed figure is read only when it will be drawn, so the column is not touched
        ' otherwise.
        If showIndividualProfit Then
            profit2 = tb.BetsData.Rows(actualRowIndex)("AltLevelProfitClosed").ToString
        End If
        ' A change in either text repaints the cell. Both texts are then stored so the next update
        ' compares against them.
        If profit1 <> lastProfit1 Or profit2 <> lastProfit2 Then
            Me.DataGridView.InvalidateCell(Me)
        End If
        lastProfit1 = profit1
        lastProfit2 = profit2
    End Sub
    Protected Overrides Sub Paint(graphics As System.Drawing.Graphics, clipBounds As System.Drawing.Rectangle, cellBounds As System.Drawing.Rectangle, rowIndex As Integer, cellState As System.Windows.Forms.DataGridViewElementStates, value As Object, formattedValue As Object, errorText As String, cellStyle As System.Windows.Forms.DataGridViewCellStyle, advancedBorderStyle As System.Windows.Forms.DataGridViewAdvancedBorderStyle, paintParts As System.Windows.Forms.DataGridViewPaintParts)
        Try
            ' Removing the row divider from the height keeps the fill and border off the divider
            ' line. Every Paint in this file does this first.
            cellBounds.Height -= Me.DataGridView.RowTemplate.DividerHeight
            Dim r As Rectangle
            Dim fmt As New StringFormat
            ' The font is built from the current settings on every paint, so changes to the font
            ' name or size appear on the next repaint. It is disposed at the end of the Try.
            Dim fnt As New Font(My.Settings.gridFontName, CSng(My.Settings.gridFontSize))
            Dim fmt1 As New StringFormat
            fmt1.Alignment = StringAlignment.Center
            fmt1.LineAlignment = StringAlignment.Center
            fmt.Alignment = StringAlignment.Far
            ' The background is a fixed pale green, not the interface colour from settings used by
            ' the other cells.
            graphics.FillRectangle(Brushes.PaleGreen, cellBounds)
            If profit1 <> "" Then
                ' The main figure is centred in the whole cell, black when zero or positive and
                ' red when negative. Both branches of the showIndividualProfit test draw it the
                ' same way.
                If profit >= 0 Then
                    If Not showIndividualProfit Then
                        graphics.DrawString(FormatNumber(profit), fnt, Brushes.Black, cellBounds, fmt1)
                    Else
                        graphics.DrawString(FormatNumber(profit), fnt, Brushes.Black, cellBounds, fmt1)
                    End If
                Else
                    If Not showIndividualProfit Then
                        graphics.DrawString(FormatNumber(profit), fnt, Brushes.Red, cellBounds, fmt1)
                    Else
                        graphics.DrawString(FormatNumber(profit), fnt, Brushes.Red, cellBounds, fmt1)
                    End If
                End If
                If showIndividualProfit Then
                    ' A 13-pixel strip starts 12 pixels above the bottom edge. For example, a cell
                    ' at Y 100 with height 30 has bottom 130, so the strip covers Y 118 to 131.
                    ' Text in it is right-aligned through fmt (Far).
                    r = New Rectangle(cellBounds.X, cellBounds.Bottom - 12, cellBounds.Width, 13)
                    Using smallFnt As New Font("Courier", 7)
                        ' profit2 is converted again here for each test and draw. Its sign picks
                        ' black or red the same way as the main figure.
                        If getVal(profit2) >= 0 Then
                            graphics.DrawString(FormatNumber(getVal(profit2)), smallFnt, Brushes.Black, r, fmt)
                        Else
                            graphics.DrawString(FormatNumber(getVal(profit2)), smallFnt, Brushes.Red, r, fmt)
                        End If
                    End Using
                End If
            End If
            If hilite_ Then
                ' The red highlight is inset 2 pixels from the top-left corner. Width and height
                ' shrink by 3 so the 2-pixel pen stays inside the cell.
                Dim rect As New Rectangle(cellBounds.X + 2, cellBounds.Y + 2, cellBounds.Width - 3, cellBounds.Height - 3)
                Using pn As New Pen(Color.Red, 2)
                    graphics.DrawRectangle(pn, rect)
                End Using
            End If
            ' The grid line is drawn last so it sits on top of the fill and any highlight.
            graphics.DrawRectangle(CType(Me.DataGridView, StandardGrid).gridLinePen, cellBounds)
            fmt.Dispose()
            fmt1.Dispose()
            fnt.Dispose()
        Catch ex As Exception
        End Try
    End Sub
End Class

''' <summary>
''' Shows the reductionFactor column. Brushes, font and StringFormat belong to the cell for its
''' lifetime. Colours are re-checked before each paint, but the font keeps the name and size read
''' from settings when the cell was created.
''' </summary>
Friend Class reductionFactorCell
    Inherits DataGridViewTextBoxCell
    Private reductionFactor As String
    Private prevReductionFactor As String
    Private backBr As New SolidBrush(My.Settings.gridInterfaceBackColor)
    Private foreBr As New SolidBrush(My.Settings.gridInterfaceForeColor)
    Private fnt As New Font(My.Settings.gridFontName, My.Settings.gridFontSize)
    Private fmt As New StringFormat
    Public Sub updateDisplay(ByVal rowIndex As Integer)
        Dim tb As betfairTabPage = DirectCast(Me.DataGridView, StandardGrid).tb
        Dim actualRowIndex As Integer
        If tb.gridSortOrder.SelectedIndex = 0 Then
            actualRowIndex = rowIndex
        Else
            actualRowIndex = CInt(Val(tb.BetsData.DefaultView(rowIndex)("index").ToString))
        End If
        ' Kept as text, so a change is detected by string comparison before any numeric
        ' conversion.
        reductionFactor = tb.BetsData.Rows(actualRowIndex)("reductionFactor").ToString
        If reductionFactor <> prevReductionFactor Then
            Me.DataGridView.InvalidateCell(Me)
        End If
        prevReductionFactor = reductionFactor
    End Sub
    ''' <summary>
    ''' Replaces a brush only when the colour in settings no longer matches. A setting change
    ''' therefore shows on the next paint without rebuilding the brushes every time.
    ''' </summary>
    Private Sub checkColors()
        If backBr.Color <> My.Settings.gridInterfaceBackColor Then
            backBr = New SolidBrush(My.Settings.gridInterfaceBackColor)
        End If
        If foreBr.Color <> My.Settings.gridInterfaceForeColor Then
            foreBr = New SolidBrush(My.Settings.gridInterfaceForeColor)
        End If
    End Sub
    Protected Overrides Sub Paint(graphics As System.Drawing.Graphics, clipBounds As System.Drawing.Rectangle, cellBounds As System.Drawing.Rectangle, rowIndex As Integer, cellState As System.Windows.Forms.DataGridViewElementStates, value As Object, formattedValue As Object, errorText As String, cellStyle As System.Windows.Forms.DataGridViewCellStyle, advancedBorderStyle As System.Windows.Forms.DataGridViewAdvancedBorderStyle, paintParts As System.Windows.Forms.DataGridViewPaintParts)
        Try
            cellBounds.Height -= Me.DataGridView.RowTemplate.DividerHeight
            checkColors()
            ' Setting the alignment on each paint gives the shared StringFormat the same centred
            ' layout every time.
            fmt.Alignment = StringAlignment.Center
            fmt.LineAlignment = StringAlignment.Center
            graphics.FillRectangle(backBr, cellBounds)
            ' The stored text goes through getVal and FormatNumber, so what appears is the
            ' formatted number, not the raw column text.
            graphics.DrawString(FormatNumber(getVal(reductionFactor)), fnt, foreBr, cellBounds, fmt)
            graphics.DrawRectangle(CType(Me.DataGridView, StandardGrid).gridLinePen, cellBounds)

        Catch ex As Exception
        End Try
    End Sub
End Class

''' <summary>
''' Same pattern as reductionFactorCell, but it reads the lastMatched column.
''' </summary>
Friend Class lastPriceCell
    Inherits DataGridViewTextBoxCell
    Private lastPrice As String
    Private prevLastPrice As String
    Private backBr As New SolidBrush(My.Settings.gridInterfaceBackColor)
    Private foreBr As New SolidBrush(My.Settings.gridInterfaceForeColor)
    Private fnt As New Font(My.Settings.gridFontName, My.Settings.gridFontSize)
    Private fmt As New StringFormat
    Public Sub updateDisplay(ByVal rowIndex As Integer)
        Dim tb As betfairTabPage = DirectCast(Me.DataGridView, StandardGrid).tb
        Dim actualRowIndex As Integer
        If tb.gridSortOrder.SelectedIndex = 0 Then
            actualRowIndex = rowIndex
        Else
            actualRowIndex = CInt(Val(tb.BetsData.DefaultView(rowIndex)("index").ToString))
        End If
        ' The comparison below is on the column text, so only a changed string repaints the cell.
        lastPrice = tb.BetsData.Rows(actualRowIndex)("lastMatched").ToString
        If lastPrice <> prevLastPrice Then
            Me.DataGridView.InvalidateCell(Me)
        End If
        prevLastPrice = lastPrice
    End Sub
    Private Sub checkColors()
        If backBr.Color <> My.Settings.gridInterfaceBackColor Then
            backBr = New SolidBrush(My.Settings.gridInterfaceBackColor)
        End If
        If foreBr.Color <> My.Settings.gridInterfaceForeColor Then
            foreBr = New SolidBrush(My.Settings.gridInterfaceForeColor)
        End If
    End Sub
    Protected Overrides Sub Paint(graphics As System.Drawing.Graphics, clipBounds As System.Drawing.Rectangle, cellBounds As System.Drawing.Rectangle, rowIndex As Integer, cellState As System.Windows.Forms.DataGridViewElementStates, value As Object, formattedValue As Object, errorText As String, cellStyle As System.Windows.Forms.DataGridViewCellStyle, advancedBorderStyle As System.Windows.Forms.DataGridViewAdvancedBorderStyle, paintParts As System.Windows.Forms.DataGridViewPaintParts)
        Try
            cellBounds.Height -= Me.DataGridView.RowTemplate.DividerHeight
            checkColors()
            fmt.Alignment = StringAlignment.Center
            fmt.LineAlignment = StringAlignment.Center
            graphics.FillRectangle(backBr, cellBounds)
            graphics.DrawString(FormatNumber(getVal(lastPrice)), fnt, foreBr, cellBounds, fmt)
            graphics.DrawRectangle(CType(Me.DataGridView, StandardGrid).gridLinePen, cellBounds)

        Catch ex As Exception
        End Try
    End Sub
End Class

''' <summary>
''' Same drawing pattern as lastPriceCell. The price comes from the exchange object's averagePrices
''' lookup, keyed by the row's selectionId, not from a BetsData column.
''' </summary>
Friend Class avgLastPriceCell
    Inherits DataGridViewTextBoxCell
    Private lastPrice As String
    Private prevLastPrice As String
    Private backBr As New SolidBrush(My.Settings.gridInterfaceBackColor)
    Private foreBr As New SolidBrush(My.Settings.gridInterfaceForeColor)
    Private fnt As New Font(My.Settings.gridFontName, My.Settings.gridFontSize)
    Private fmt As New StringFormat
    Public Sub updateDisplay(ByVal rowIndex As Integer)
        ' The whole update is guarded. If the lookup or any step throws, the previous stored price
        ' stays, and no invalidate or error reaches the caller.
        Try
            Dim tb As betfairTabPage = DirectCast(Me.DataGridView, StandardGrid).tb
            Dim actualRowIndex As Integer
            If tb.gridSortOrder.SelectedIndex = 0 Then
                actualRowIndex = rowIndex
            Else
                actualRowIndex = CInt(Val(tb.BetsData.DefaultView(rowIndex)("index").ToString))
            End If
            ' The key is the selectionId column of the mapped data row, converted to text.
            lastPrice = tb.refreshPricesObj.exchAPI.averagePrices(tb.BetsData.Rows(actualRowIndex)("selectionId").ToString)
            If lastPrice <> prevLastPrice Then
                Me.DataGridView.InvalidateCell(Me)
            End If
            prevLastPrice = lastPrice
        Catch ex As Exception
        End Try
    End Sub
    Private Sub checkColors()
        If backBr.Color <> My.Settings.gridInterfaceBackColor Then
            backBr = New SolidBrush(My.Settings.gridInterfaceBackColor)
        End If
        If foreBr.Color <> My.Settings.gridInterfaceForeColor Then
            foreBr = New SolidBrush(My.Settings.gridInterfaceForeColor)
        End If
    End Sub
    Protected Overrides Sub Paint(graphics As System.Drawing.Graphics, clipBounds As System.Drawing.Rectangle, cellBounds As System.Drawing.Rectangle, rowIndex As Integer, cellState As System.Windows.Forms.DataGridViewElementStates, value As Object, formattedValue As Object, errorText As String, cellStyle As System.Windows.Forms.DataGridViewCellStyle, advancedBorderStyle As System.Windows.Forms.DataGridViewAdvancedBorderStyle, paintParts As System.Windows.Forms.DataGridViewPaintParts)
        Try
            cellBounds.Height -= Me.DataGridView.RowTemplate.DividerHeight
            checkColors()
            fmt.Alignment = StringAlignment.Center
            fmt.LineAlignment = StringAlignment.Center
            graphics.FillRectangle(backBr, cellBounds)
            graphics.DrawString(FormatNumber(getVal(lastPrice)), fnt, foreBr, cellBounds, fmt)
            graphics.DrawRectangle(CType(Me.DataGridView, StandardGrid).gridLinePen, cellBounds)

        Catch ex As Exception
        End Try
    End Sub
End Class

''' <summary>
''' Shows the odds and stake parsed from the layToBackOdds column. They are held as Decimals, so a
''' change is detected numerically rather than by text.
''' </summary>
Friend Class layToBackCell
    Inherits DataGridViewTextBoxCell
    Private odds As Decimal
    Private stake As Decimal
    Private prevOdds As Decimal
    Private prevStake As Decimal
    Private hilite_ As Boolean
    Public Property hilite() As Boolean
        Get
            Return hilite_
        End Get
        Set(ByVal value As Boolean)
            If hilite_ = value Then Return
            hilite_ = value
            Me.DataGridView.InvalidateCell(Me)
        End Set
    End Property
    Public Sub updateDisplay(ByVal rowIndex As Integer)
        Dim tb As betfairTabPage = DirectCast(Me.DataGridView, StandardGrid).tb
        Dim actualRowIndex As Integer
        If tb.gridSortOrder.SelectedIndex = 0 Then
            actualRowIndex = rowIndex
        Else
            actualRowIndex = CInt(Val(tb.BetsData.DefaultView(rowIndex)("index").ToString))
        End If
        ' The column holds odds and stake joined by an underscore. For example, "3.5_10" gives
        ' odds 3.5 and stake 10. Text with no underscore yields a one-element array, and reading
        ' oddsStake(1) then throws out of this method, because this updateDisplay has no Try.
        Dim oddsStake() As String = Split(tb.BetsData.Rows(actualRowIndex)("layToBackOdds").ToString, "_")
        odds = getVal(oddsStake(0))
        stake = getVal(oddsStake(1))
        If odds <> prevOdds Or stake <> prevStake Then
            Me.DataGridView.InvalidateCell(Me)
        End If
        prevOdds = odds
        prevStake = stake
    End Sub
    Protected Overrides Sub Paint(graphics As System.Drawing.Graphics, clipBounds As System.Drawing.Rectangle, cellBounds As System.Drawing.Rectangle, rowIndex As Integer, cellState As System.Windows.Forms.DataGridViewElementStates, value As Object, formattedValue As Object, errorText As String, cellStyle As System.Windows.Forms.DataGridViewCellStyle, advancedBorderStyle As System.Windows.Forms.DataGridViewAdvancedBorderStyle, paintParts As System.Windows.Forms.DataGridViewPaintParts)
        Try
            cellBounds.Height -= Me.DataGridView.RowTemplate.DividerHeight
            Dim r1, r2 As Rectangle
            Dim fnt As New Font(My.Settings.gridFontName, CSng(My.Settings.gridFontSize))
            ' The odds font is 1.25 times the grid font size and bold. For example, size 8 becomes
            ' 10.
            Dim fnt1 As New Font(My.Settings.gridFontName, CSng(My.Settings.gridFontSize * 1.25), FontStyle.Bold)
            Dim fmt As New StringFormat
            fmt.Alignment = StringAlignment.Center
            fmt.LineAlignment = StringAlignment.Center
            ' The cell is split into two equal halves: odds on top, stake below. CInt rounds half
            ' to even, so a height of 25 gives halves of 12 (12.5 rounds to 12). Height 30 gives
            ' 15 each.
            r1 = New Rectangle(cellBounds.X, cellBounds.Y, cellBounds.Width, CInt(cellBounds.Height / 2))
            r2 = New Rectangle(r1.X, r1.Y + r1.Height, r1.Width, r1.Height)
            ' The colour is read from settings by string key on each paint. layToBackAvgOddsCell
            ' fills with the same colour.
            Using br As New SolidBrush(My.Settings("backOddsColor"))
                graphics.FillRectangle(br, cellBounds)
            End Using
            graphics.DrawString(odds, fnt1, Brushes.Black, r1, fmt)
            ' The stake is prefixed with currencySymbol and uses Decimal.ToString, not
            ' FormatNumber. Its digits therefore follow the stored value.
            graphics.DrawString(currencySymbol & stake.ToString, fnt, Brushes.Black, r2, fmt)
            If hilite_ Then
                Dim rect As New Rectangle(cellBounds.X + 2, cellBounds.Y + 2, cellBounds.Width - 3, cellBounds.Height - 3)
                Using pn As New Pen(Color.Red, 2)
                    graphics.DrawRectangle(pn, rect)
                End Using
            End If
            graphics.DrawRectangle(CType(Me.DataGridView, StandardGrid).gridLinePen, cellBounds)
            fmt.Dispose()
            fnt.Dispose()
            fnt1.Dispose()

        Catch ex As Exception
        End Try
    End Sub
End Class

''' <summary>
''' Shows the matched lay-to-back odds. Unlike the other cells, the value comes from the tab page's
''' layToBackMatchedOdds, indexed by the mapped data row.
''' </summary>
Friend Class layToBackAvgOddsCell
    Inherits DataGridViewTextBoxCell
    Private odds As Decimal
    Private prevOdds As Decimal
    Public Sub updateDisplay(ByVal rowIndex As Integer)
        Dim tb As betfairTabPage = DirectCast(Me.DataGridView, StandardGrid).tb
        Dim actualRowIndex As Integer
        If tb.gridSortOrder.SelectedIndex = 0 Then
            actualRowIndex = rowIndex
        Else
            actualRowIndex = CInt(Val(tb.BetsData.DefaultView(rowIndex)("index").ToString))
        End If
        ' The index used is the underlying data row, not the displayed row, so sorting does not
        ' change which runner's odds appear.
        odds = tb.layToBackMatchedOdds(actualRowIndex)
        If odds <> prevOdds Then
            Me.DataGridView.InvalidateCell(Me)
        End If
        prevOdds = odds
    End Sub
    Protected Overrides Sub Paint(graphics As System.Drawing.Graphics, clipBounds As System.Drawing.Rectangle, cellBounds As System.Drawing.Rectangle, rowIndex As Integer, cellState As System.Windows.Forms.DataGridViewElementStates, value As Object, formattedValue As Object, errorText As String, cellStyle As System.Windows.Forms.DataGridViewCellStyle, advancedBorderStyle As System.Windows.Forms.DataGridViewAdvancedBorderStyle, paintParts As System.Windows.Forms.DataGridViewPaintParts)
        Try
            cellBounds.Height -= Me.DataGridView.RowTemplate.DividerHeight
            Dim fnt As New Font(My.Settings.gridFontName, CSng(My.Settings.gridFontSize))
            Dim fnt1 As New Font(My.Settings.gridFontName, CSng(My.Settings.gridFontSize * 1.25), FontStyle.Bold)
            Dim fmt As New StringFormat
            fmt.Alignment = StringAlignment.Center
            fmt.LineAlignment = StringAlignment.Center
            Using br As New SolidBrush(My.Settings("backOddsColor"))
                graphics.FillRectangle(br, cellBounds)
            End Using
            ' The odds are drawn bold and centred over the whole cell, with no stake line under
            ' them.
            graphics.DrawString(odds, fnt1, Brushes.Black, cellBounds, fmt)
            graphics.DrawRectangle(CType(Me.DataGridView, StandardGrid).gridLinePen, cellBounds)
            fmt.Dispose()
            fnt.Dispose()
            fnt1.Dispose()

        Catch ex As Exception
        End Try
    End Sub
End Class

''' <summary>
''' Same pattern as reductionFactorCell, but it reads the totalMatched column.
''' </summary>
Friend Class totalMatchedCell
    Inherits DataGridViewTextBoxCell
    Private totalMatched As String
    Private prevTotalMatched As String
    Private backBr As New SolidBrush(My.Settings.gridInterfaceBackColor)
    Private foreBr As New SolidBrush(My.Settings.gridInterfaceForeColor)
    Private fnt As New Font(My.Settings.gridFontName, My.Settings.gridFontSize)
    Private fmt As New StringFormat
    Public Sub updateDisplay(ByVal rowIndex As Integer)
        Dim tb As betfairTabPage = DirectCast(Me.DataGridView, StandardGrid).tb
        Dim actualRowIndex As Integer
        If tb.gridSortOrder.SelectedIndex = 0 Then
            actualRowIndex = rowIndex
        Else
            actualRowIndex = CInt(Val(tb.BetsData.DefaultView(rowIndex)("index").ToString))
        End If
        ' The comparison below is on the column text. A repaint happens only when this text
        ' changes between updates.
        totalMatched = tb.BetsData.Rows(actualRowIndex)("totalMatched").ToString
        If totalMatched <> prevTotalMatched Then
            Me.DataGridView.InvalidateCell(Me)
        End If
        prevTotalMatched = totalMatched
    End Sub
    Private Sub checkColors()
        If backBr.Color <> My.Settings.gridInterfaceBackColor Then
            backBr = New SolidBrush(My.Settings.gridInterfaceBackColor)
        End If
        If foreBr.Color <> My.Settings.gridInterfaceForeColor Then
            foreBr = New SolidBrush(My.Settings.gridInterfaceForeColor)
        End If
    End Sub
    Protected Overrides Sub Paint(graphics As System.Drawing.Graphics, clipBounds As System.Drawing.Rectangle, cellBounds As System.Drawing.Rectangle, rowIndex As Integer, cellState As System.Windows.Forms.DataGridViewElementStates, value As Object, formattedValue As Object, errorText As String, cellStyle As System.Windows.Forms.DataGridViewCellStyle, advancedBorderStyle As System.Windows.Forms.DataGridViewAdvancedBorderStyle, paintParts As System.Windows.Forms.DataGridViewPaintParts)
        Try
            cellBounds.Height -= Me.DataGridView.RowTemplate.DividerHeight
            checkColors()
            fmt.Alignment = StringAlignment.Center
            fmt.LineAlignment = StringAlignment.Center
            graphics.FillRectangle(backBr, cellBounds)
            ' The stored text is converted with getVal and formatted with FormatNumber before
            ' drawing.
            graphics.DrawString(FormatNumber(getVal(totalMatched)), fnt, foreBr, cellBounds, fmt)
            graphics.DrawRectangle(CType(Me.DataGridView, StandardGrid).gridLinePen, cellBounds)

        Catch ex As Exception
        End Try
    End Sub
End Class
