' Custom DataGridView cell types paint the ladder grid columns directly with GDI+. Each one reads
' its row's values from the owning myLadderGrid's ladderData table, using the row index and a
' column name, and ignores the value passed to Paint. Colours are read from My.Settings on every
' paint, so the brushes kept as fields are recoloured each time and setting changes show without
' rebuilding cells. Each Paint fills the cell, draws a border in the grid colour and may overlay
' text or highlights. The cells also read state held on the grid: risk price bands, best prices,
' the last matched price and click-highlight progress.
Imports System.Windows.Forms

''' <summary>
''' Draws a traded-volume bar from the row's "totalTraded" string, which holds three
''' semicolon-separated fields: a width fraction, the volume for the label, and a second width
''' fraction for the green overlay.
''' </summary>
Class totalTradedColumn : Inherits DataGridViewTextBoxCell
    Dim backBr As New SolidBrush(My.Settings.ladderInterfaceBackColor)
    Dim foreBr As New SolidBrush(My.Settings.ladderInterfaceForeColor)
    ''' <summary>
    ''' Returns a new brush on every call, so the caller owns it and must dispose it; Paint does
    ''' this with Using.
    ''' </summary>
    Private Function getHighLightForeBr() As SolidBrush
        Dim r, g, b As Integer
        r = My.Settings.ladderInterfaceForeColor.R
        g = My.Settings.ladderInterfaceForeColor.G
        b = My.Settings.ladderInterfaceForeColor.B
        ' If any channel is 50 or less, all three are raised by 50; otherwise all are lowered by
        ' 100, each kept within 0 to 255. For example, (30, 120, 200) becomes (80, 170, 250), and (200, 200, 200) becomes
        ' (100, 100, 100).
        If r <= 50 Or g <= 50 Or b <= 50 Then
            r += 50
            g += 50
            b += 50
        Else
            r -= 100
            g -= 100
            b -= 100
        End If
        Return New SolidBrush(Color.FromArgb(Math.Min(255, Math.Max(0, r)), Math.Min(255, Math.Max(0, g)), Math.Min(255, Math.Max(0, b))))
    End Function
    Protected Overrides Sub Paint(graphics As Graphics, clipBounds As Rectangle, cellBounds As Rectangle, rowIndex As Integer, cellState As DataGridViewElementStates,
                                  value As Object, formattedValue As Object,
                                  errorText As String, cellStyle As DataGridViewCellStyle,
                                  advancedBorderStyle As DataGridViewAdvancedBorderStyle, paintParts As DataGridViewPaintParts)
        Try
            Dim totalTraded As String
            ' If the cast fails or the row is missing, the Catch below swallows the error and the
            ' cell is left unpainted for this pass.
            totalTraded = CType(CType(Me.DataGridView, myLadderGrid).ladderData.Rows(rowIndex)("totalTraded"), String)

            Dim adjCellBounds As Rectangle
            ' One pixel narrower than the cell, so the bars and the label stop short of the right
            ' edge.
            adjCellBounds = New Rectangle(cellBounds.X, cellBounds.Y, cellBounds.Width - 1, cellBounds.Height)
            graphics.SmoothingMode = Drawing2D.SmoothingMode.HighSpeed
            graphics.PixelOffsetMode = Drawing2D.PixelOffsetMode.HighSpeed
            ' Recoloured on every paint so changed settings take effect without recreating the
            ' cell.
            backBr.Color = My.Settings.ladderInterfaceBackColor
            foreBr.Color = My.Settings.ladderInterfaceForeColor
            Dim parts() As String = Split(totalTraded, ";")
            ' Any string that doesn't split into exactly three fields gets only the background
            ' fill.
            If parts.Length = 3 Then
                ' The first field scales the usable width, and Int truncates the result. For
                ' example, a usable width of 79 and a fraction of 0.5 give a 39-pixel bar.
                Dim newWidth As Integer = CInt(Int(adjCellBounds.Width * getVal(parts(0))))


                graphics.FillRectangle(backBr, cellBounds)
                ' Both branches draw the yellow bar. With the setting on, a green bar sized from
                ' the third field starts at the same left edge and is painted over it, so yellow
                ' shows only where it is longer than the green bar.
                If Not My.Settings.highlightLast60SecsTradedVolLadder Then
                    graphics.FillRectangle(Brushes.Yellow, New Rectangle(adjCellBounds.Left, adjCellBounds.Top, newWidth, adjCellBounds.Height))
                Else
                    graphics.FillRectangle(Brushes.Yellow, New Rectangle(adjCellBounds.Left, adjCellBounds.Top, newWidth, adjCellBounds.Height))

                    newWidth = Int(adjCellBounds.Width * getVal(parts(2)))
                    Using greenBr As New SolidBrush(Color.FromArgb(150, 255, 150))
                        graphics.FillRectangle(greenBr, New Rectangle(adjCellBounds.Left, adjCellBounds.Top, newWidth, adjCellBounds.Height))
                    End Using
                End If
                Dim vstr As String
                ' Volumes of 1000 or more are shown in thousands with one decimal, so 1500 becomes
                ' "1.5K". Smaller volumes are rounded to a whole number, so 999 stays "999".
                If getVal(parts(1)) >= 1000 Then vstr = Format(getVal(parts(1)) / 1000, "0.0K") Else vstr = Format(getVal(parts(1)), "0")
                ' A volume that formats to "0" draws no label at all.
                If vstr <> "0" Then
                    Using labelFont As New Font(My.Settings.ladderFont, 8, FontStyle.Bold), labelBr As SolidBrush = getHighLightForeBr()
                        graphics.DrawString(vstr, labelFont, labelBr, adjCellBounds)
                    End Using
                End If
            Else
                graphics.FillRectangle(backBr, cellBounds)
            End If
            ' The border is drawn last so it stays on top of the bars.
            Using gridPen As New Pen(Me.DataGridView.GridColor)
                graphics.DrawRectangle(gridPen, cellBounds)
            End Using
        Catch ex As Exception

        End Try

    End Sub

End Class

''' <summary>
''' Fills the cell blue when the row's value for this column is nonzero and with the background
''' colour otherwise; it draws no text.
''' </summary>
Class tickOffsetColumn : Inherits DataGridViewTextBoxCell
    Dim backBr As New SolidBrush(My.Settings.ladderInterfaceBackColor)
    Protected Overrides Sub Paint(graphics As Graphics, clipBounds As Rectangle, cellBounds As Rectangle, rowIndex As Integer, cellState As DataGridViewElementStates,
                                  value As Object, formattedValue As Object,
                                  errorText As String, cellStyle As DataGridViewCellStyle,
                                  advancedBorderStyle As DataGridViewAdvancedBorderStyle, paintParts As DataGridViewPaintParts)
        Try
            ' The grid column's Name is used as the ladderData column name, so the two must match.
            Dim tickOffset As Decimal = CType(CType(Me.DataGridView, myLadderGrid).ladderData.Rows(rowIndex)(Me.DataGridView.Columns(Me.ColumnIndex).Name), Decimal)
            backBr.Color = My.Settings.ladderInterfaceBackColor
            graphics.SmoothingMode = Drawing2D.SmoothingMode.HighSpeed
            graphics.PixelOffsetMode = Drawing2D.PixelOffsetMode.HighSpeed
            Dim br As SolidBrush
            If tickOffset <> 0 Then
                br = Brushes.Blue
            Else
                br = backBr
            End If
            graphics.FillRectangle(br, cellBounds)

            Using gridPen As New Pen(Me.DataGridView.GridColor)
                graphics.DrawRectangle(gridPen, cellBounds)
            End Using
        Catch ex As Exception

        End Try

    End Sub
End Class

''' <summary>
''' Colours the cell by priority: red for any nonzero stop loss, dark orange for -1, green when
''' there is no stop loss but the matching cash-back value is nonzero, and the background colour
''' otherwise.
''' </summary>
Class stopLossColumn : Inherits DataGridViewTextBoxCell
    Dim backBr As New SolidBrush(My.Settings.ladderInterfaceBackColor)

    Protected Overrides Sub Paint(graphics As Graphics, clipBounds As Rectangle, cellBounds As Rectangle, rowIndex As Integer, cellState As DataGridViewElementStates,
                                  value As Object, formattedValue As Object,
                                  errorText As String, cellStyle As DataGridViewCellStyle,
                                  advancedBorderStyle As DataGridViewAdvancedBorderStyle, paintParts As DataGridViewPaintParts)
        Try
            Dim ladderData As DataTable
            ladderData = CType(Me.DataGridView, myLadderGrid).ladderData

            Dim stopLossValue As Decimal
            stopLossValue = ladderData.Rows(rowIndex)(Me.DataGridView.Columns(Me.ColumnIndex).Name)

            Dim isCashBackStr As String, isCashBack As Decimal
            ' The "stopLossBack" column pairs with "cbBack", and any other column name pairs with
            ' "cbLay".
            If Me.DataGridView.Columns(Me.ColumnIndex).Name = "stopLossBack" Then isCashBackStr = "cbBack" Else isCashBackStr = "cbLay"

            isCashBack = ladderData.Rows(rowIndex)(isCashBackStr)
            backBr.Color = My.Settings.ladderInterfaceBackColor
            graphics.SmoothingMode = Drawing2D.SmoothingMode.HighSpeed
            graphics.PixelOffsetMode = Drawing2D.PixelOffsetMode.HighSpeed
            Dim br As SolidBrush
            ' For example, a stop loss of 0 with cbLay 5 gives green, while a stop loss of -1
            ' gives dark orange whatever the cash-back value is.
            If stopLossValue <> 0 Then
                If stopLossValue <> -1 Then br = Brushes.Red Else br = Brushes.DarkOrange
            Else
                If isCashBack <> 0 Then
                    br = Brushes.Green
                Else
                    br = backBr
                End If
            End If
            graphics.FillRectangle(br, cellBounds)

            Using gridPen As New Pen(Me.DataGridView.GridColor)
                graphics.DrawRectangle(gridPen, cellBounds)
            End Using

        Catch ex As Exception

        End Try
    End Sub
End Class

''' <summary>
''' Shades stake cells by the risk band their price falls in, draws any nonzero stake, and overlays
''' a yellow click highlight that narrows as its progress value grows.
''' </summary>
Class ladderStakeColumn : Inherits DataGridViewTextBoxCell
    Dim hiliteClickBrush As New SolidBrush(Color.FromArgb(150, 255, 255, 0))
    Dim backBr As New SolidBrush(My.Settings.ladderInterfaceBackColor)
    Dim foreBr As New SolidBrush(My.Settings.ladderInterfaceForeColor)

    Protected Overrides Sub Paint(graphics As Graphics, clipBounds As Rectangle, cellBounds As Rectangle, rowIndex As Integer, cellState As DataGridViewElementStates,
                                  value As Object, formattedValue As Object,
                                  errorText As String, cellStyle As DataGridViewCellStyle,
                                  advancedBorderStyle As DataGridViewAdvancedBorderStyle, paintParts As DataGridViewPaintParts)

        ' This method has no Try block, so a bad cast or missing row raises out of Paint instead
        ' of being swallowed.
        Dim fmt As New StringFormat

        Dim ladderData As DataTable
        ladderData = CType(Me.DataGridView, myLadderGrid).ladderData
        Dim vGrid As myLadderGrid

        vGrid = CType(Me.DataGridView, myLadderGrid)

        Dim layStake As Decimal
        Dim cName As String = Me.DataGridView.Columns(Me.ColumnIndex).Name

        backBr.Color = My.Settings.ladderInterfaceBackColor
        foreBr.Color = My.Settings.ladderInterfaceForeColor

        Dim backSelectedRunnerBrush As SolidBrush
        Dim price As Decimal = CType(vGrid.ladderData.Rows(rowIndex)("price"), Decimal)


        fmt.Alignment = StringAlignment.Center
        fmt.LineAlignment = StringAlignment.Center
        backSelectedRunnerBrush = backBr

        ' Back bands apply only when backLowRisk is nonzero, and the first matching test wins. For
        ' example, with backHighRisk 3 and backLowRisk 5, a price of 4 misses the green and red
        ' ranges and gets amber.
        If (cName = "backStake") And vGrid.backLowRisk <> 0 Then
            If price >= vGrid.backLowRisk And price <= vGrid.backSafe Then
                backSelectedRunnerBrush = New SolidBrush(Color.FromArgb(220, 255, 220))
            ElseIf price >= vGrid.backRisky And price <= vGrid.backHighRisk Then
                backSelectedRunnerBrush = New SolidBrush(Color.FromArgb(255, 220, 220))
            ElseIf price > vGrid.backHighRisk And price < vGrid.backLowRisk Then
                backSelectedRunnerBrush = New SolidBrush(Color.FromArgb(255, 234, 132))
            End If
        End If

        ' Lay bands mirror the back ones with the bounds reversed: green runs from laySafe to
        ' layLowRisk, red from layHighRisk to layRisky, and amber lies strictly between layLowRisk
        ' and layHighRisk.
        If (cName = "layStake") And vGrid.layLowRisk <> 0 Then
            If price >= vGrid.laySafe And price <= vGrid.layLowRisk Then
                backSelectedRunnerBrush = New SolidBrush(Color.FromArgb(220, 255, 220))
            ElseIf price >= vGrid.layHighRisk And price <= vGrid.layRisky Then
                backSelectedRunnerBrush = New SolidBrush(Color.FromArgb(255, 220, 220))
            ElseIf price > vGrid.layLowRisk And price < vGrid.layHighRisk Then
                backSelectedRunnerBrush = New SolidBrush(Color.FromArgb(255, 234, 132))
            End If
        End If
        graphics.FillRectangle(backSelectedRunnerBrush, cellBounds)
        If backSelectedRunnerBrush IsNot backBr Then backSelectedRunnerBrush.Dispose()

        Using gridPen As New Pen(Me.DataGridView.GridColor)
            graphics.DrawRectangle(gridPen, cellBounds)
        End Using


        ' The stake comes from the column named like this grid column, and it is drawn centred
        ' only when nonzero.
        layStake = ladderData.Rows(rowIndex)(cName)
        If layStake <> 0 Then
            graphics.DrawString(layStake.ToString, cellStyle.Font, foreBr, cellBounds, fmt)
        Else
            graphics.DrawString("", cellStyle.Font, foreBr, cellBounds, fmt)
        End If
        fmt.Dispose()

        ' Builds the key from the upper-cased first letter of the column name, the grid's
        ' selectionIndex and the price, so "backStake" on selection 2 gives "B_2_" followed by the
        ' price. Whatever fills hiliteClickElapsedPC must build its keys the same way.
        Dim s As String = Mid(cName, 1, 1).ToUpper & "_" & vGrid.selectionIndex.ToString & "_" & getVal(price)
        If vGrid.hiliteClickElapsedPC.ContainsKey(s) Then
            Dim hilitePC As Double = vGrid.hiliteClickElapsedPC(s)
            ' Half the width times the progress value is cut from each side. For example, a
            ' 60-pixel cell at 0.5 gives a reduction of 15 and a 30-pixel highlight centred in the
            ' cell; at 1 the width reaches zero.
            Dim reducedWidth As Double = cellBounds.Width / 2 * hilitePC
            Dim adjcellBounds As Rectangle
            If hilitePC > 0 Then
                ' Starting one pixel down and one pixel shorter keeps the top border line visible.
                adjcellBounds = New Rectangle(cellBounds.X + reducedWidth, cellBounds.Y + 1, cellBounds.Width - reducedWidth * 2, cellBounds.Height - 1)
            Else
                adjcellBounds = New Rectangle(cellBounds.X, cellBounds.Y + 1, cellBounds.Width, cellBounds.Height - 1)
            End If
            ' The brush has alpha 150 and is drawn after the text, so the stake still shows
            ' through the highlight.
            graphics.FillRectangle(hiliteClickBrush, adjcellBounds)
        End If


    End Sub

End Class

''' <summary>
''' Paints available-money cells. The background depends on whether this is the back or lay column,
''' on the best-odds flags and on two display settings; any nonzero amount is drawn centred.
''' </summary>
Class ladderMoneyColumn : Inherits DataGridViewTextBoxCell
    Public bOdds, fBestOdds As Boolean
    ''' <summary>
    ''' The setter repaints only on a real change, and it needs the cell to belong to a grid at that
    ''' time. Clearing it also clears firstBestOdds, and one invalidate covers both.
    ''' </summary>
    Public Property bestOdds As Boolean
        Set(ByVal e As Boolean)
            If bOdds <> e Then
                If Not e Then fBestOdds = False
                bOdds = e
                DataGridView.InvalidateCell(Me)
            End If
        End Set
        Get
            Return bOdds
        End Get
    End Property

    Public Property firstBestOdds As Boolean
        Set(ByVal e As Boolean)
            If fBestOdds <> e Then
                fBestOdds = e
                DataGridView.InvalidateCell(Me)
            End If
        End Set
        Get
            Return fBestOdds
        End Get
    End Property

    Dim backOddsBrush, darkBackOddsBrush, layOddsBrush, darkLayOddsBrush As SolidBrush
    Dim backOddsColor, layOddsColor, darkBackOddsColor, darkLayOddsColor As Color
    Dim backBr As New SolidBrush(My.Settings.ladderInterfaceBackColor)
    Dim foreBr As New SolidBrush(My.Settings.ladderInterfaceForeColor)
    ''' <summary>
    ''' Lowers each channel by 50 only when the channel is at least 50 and leaves it unchanged
    ''' otherwise, and the result is opaque. For example, (40, 200, 255) becomes (40, 150, 205).
    ''' </summary>
    Public Function darkenColor(col As Color) As Color
        Dim r, g, b As Byte
        r = col.R
        g = col.G
        b = col.B
        If r >= 50 Then r -= 50
        If g >= 50 Then g -= 50
        If b >= 50 Then b -= 50
        Return Color.FromArgb(r, g, b)

    End Function
    ''' <summary>
    ''' Created on the first paint and then recoloured to the grid colour on every later paint.
    ''' </summary>
    Private borderPen As Pen
    Dim fmt As New StringFormat
    ''' <summary>
    ''' Brushes are created once here, and Paint resets their colours from settings each time it
    ''' runs.
    ''' </summary>
    Public Sub New()
        backOddsBrush = New SolidBrush(My.Settings.backOddsColor)
        layOddsBrush = New SolidBrush(My.Settings.layOddsColor)
        darkBackOddsBrush = New SolidBrush(darkenColor(My.Settings.backOddsColor))
        darkLayOddsBrush = New SolidBrush(darkenColor(My.Settings.layOddsColor))
        fmt.Alignment = StringAlignment.Center
        fmt.LineAlignment = StringAlignment.Center
    End Sub
    Protected Overrides Sub Paint(graphics As Graphics, clipBounds As Rectangle, cellBounds As Rectangle, rowIndex As Integer, cellState As DataGridViewElementStates,
                                  value As Object, formattedValue As Object,
                                  errorText As String, cellStyle As DataGridViewCellStyle,
                                  advancedBorderStyle As DataGridViewAdvancedBorderStyle, paintParts As DataGridViewPaintParts)

        Try
            graphics.SmoothingMode = Drawing2D.SmoothingMode.HighSpeed
            graphics.PixelOffsetMode = Drawing2D.PixelOffsetMode.HighSpeed
            backBr.Color = My.Settings.ladderInterfaceBackColor
            foreBr.Color = My.Settings.ladderInterfaceForeColor

            backOddsColor = My.Settings.backOddsColor
            layOddsColor = My.Settings.layOddsColor
            darkBackOddsColor = darkenColor(My.Settings.backOddsColor)
            darkLayOddsColor = darkenColor(My.Settings.layOddsColor)

            backOddsBrush.Color = My.Settings.backOddsColor
            layOddsBrush.Color = My.Settings.layOddsColor
            darkBackOddsBrush.Color = darkenColor(My.Settings.backOddsColor)
            darkLayOddsBrush.Color = darkenColor(My.Settings.layOddsColor)

            Dim vGrid As myLadderGrid
            vGrid = CType(Me.DataGridView, myLadderGrid)
            Dim ladderData As DataTable
            ladderData = CType(Me.DataGridView, myLadderGrid).ladderData

            Dim br As SolidBrush
            Dim money As Decimal
            Dim price As Decimal
            price = CType(ladderData.Rows(rowIndex)("price"), Decimal)
            money = CType(ladderData.Rows(rowIndex)(Me.DataGridView.Columns(Me.ColumnIndex).Name), Decimal)
            ' In the back column, a price below the best lay price gets the plain background when
            ' ladderNoOffersWhiteBackground is on. For example, with a best lay of 3.0, a price of
            ' 2.9 gets backBr. Best-odds cells are always dark. Other cells are dark only if they
            ' hold money and ladderHighlightAllOffers is on.
            If Me.DataGridView.Columns(Me.ColumnIndex).Name = "backMoneyAvail" Then
                If price < vGrid.best3LayPrices(0) And My.Settings.ladderNoOffersWhiteBackground Then
                    br = backBr
                ElseIf Not bOdds Then
                    If money <> 0 And My.Settings.ladderHighlightAllOffers Then br = darkBackOddsBrush Else br = backOddsBrush
                Else
                    br = darkBackOddsBrush
                End If
            Else
                ' The lay column mirrors this: the plain background applies above the best back
                ' price.
                If price > vGrid.best3BackPrices(0) And My.Settings.ladderNoOffersWhiteBackground Then
                    br = backBr
                ElseIf Not bOdds Then
                    If money <> 0 And My.Settings.ladderHighlightAllOffers Then br = darkLayOddsBrush Else br = layOddsBrush
                Else
                    br = darkLayOddsBrush
                End If
            End If
            graphics.FillRectangle(br, cellBounds)

            If money <> 0 Then
                graphics.DrawString(money.ToString, cellStyle.Font, foreBr, cellBounds, fmt)
            End If

            If IsNothing(borderPen) Then borderPen = New Pen(Me.DataGridView.GridColor)
            borderPen.Color = Me.DataGridView.GridColor
            graphics.DrawRectangle(borderPen, cellBounds)

            ' The first best-odds cell gets a red rectangle inset one pixel inside the grid
            ' border.
            If fBestOdds Then
                Dim adjCellBounds As Rectangle
                adjCellBounds = New Rectangle(cellBounds.X + 1, cellBounds.Y + 1, cellBounds.Width - 2, cellBounds.Height - 2)
                graphics.DrawRectangle(Pens.Red, adjCellBounds)
            End If
        Catch ex As Exception

        End Try

    End Sub

End Class

''' <summary>
''' Paints the price column, marking the last matched price and, optionally, emphasising a fixed set
''' of prices.
''' </summary>
Class ladderPriceColumn : Inherits DataGridViewTextBoxCell

    Protected Overrides Sub Paint(graphics As Graphics, clipBounds As Rectangle, cellBounds As Rectangle, rowIndex As Integer, cellState As DataGridViewElementStates,
                                  value As Object, formattedValue As Object,
                                  errorText As String, cellStyle As DataGridViewCellStyle,
                                  advancedBorderStyle As DataGridViewAdvancedBorderStyle, paintParts As DataGridViewPaintParts)


        Dim ladderData As DataTable
        ladderData = CType(Me.DataGridView, myLadderGrid).ladderData
        Dim price As Decimal
        Dim fmt As New StringFormat
        Dim f As Font
        Dim fore As Color = My.Settings.ladderPricesForeColour

        fmt.Alignment = StringAlignment.Center
        fmt.LineAlignment = StringAlignment.Center
        price = CType(ladderData.Rows(rowIndex)("price"), Decimal)

        graphics.SmoothingMode = Drawing2D.SmoothingMode.HighSpeed
        graphics.PixelOffsetMode = Drawing2D.PixelOffsetMode.HighSpeed

        Dim back As Color
        ' The last matched price row turns green when priceDirection is 0 and red for any other
        ' value.
        If price = CType(Me.DataGridView, myLadderGrid).lastPriceMatched Then
            If CType(Me.DataGridView, myLadderGrid).priceDirection = 0 Then
                back = Color.Green
            Else
                back = Color.Red
            End If
        Else
            back = My.Settings.ladderPricesBackColour
        End If

        f = cellStyle.Font

        ' With ladderHiliteCrossover on, the prices 2, 3, 4, 6, 10, 20, 30, 50 and 100 get a bold
        ' font with the foreground and background colours swapped. For example, a last matched
        ' price of 10 with direction 0 is drawn as green text on the price foreground colour.
        If My.Settings.ladderHiliteCrossover Then
            Select Case 1
                Case 1 'new values
                    Select Case price
                        Case 2, 3, 4, 6, 10, 20, 30, 50, 100
                            f = New Font(cellStyle.Font, FontStyle.Bold)
                            Dim tempc As Color = fore
                            fore = back
                            back = tempc
                        Case Else
                            f = cellStyle.Font
                    End Select
                Case 2, 3
                    Select Case price
                        Case 3, 4, 10, 20, 50, 200
                            f = New Font(cellStyle.Font, FontStyle.Bold)
                            Dim tempc As Color = fore
                            fore = back
                            back = tempc
                        Case Else
                            f = cellStyle.Font
                    End Select
            End Select
        End If

        ' The brushes and pen are disposed here. The font is disposed only if a bold copy was
        ' made, and never the style's own font.
        Using backBrush As New SolidBrush(back), gridPen As New Pen(Me.DataGridView.GridColor), foreBrush As New SolidBrush(fore)
            graphics.FillRectangle(backBrush, cellBounds)

            graphics.DrawRectangle(gridPen, cellBounds)
            graphics.DrawString(price.ToString, f, foreBrush, cellBounds, fmt)
        End Using
        If f IsNot cellStyle.Font Then f.Dispose()
        fmt.Dispose()

    End Sub
End Class
