''' <summary>
''' Three custom grid cells draw their own content from the `tb` object held by the owning
''' `StandardGrid`: a lay-column header cell showing a book percentage, a notes cell showing the
''' first line of a horse's notes, and a three-part cell showing tote dividends with colour coding.
''' Each cell's `updateDisplay` copies current values from `tb` into fields and invalidates the cell
''' only when a value differs from the previous call. `Paint` then draws from those cached fields
''' rather than the cell value, so `updateDisplay` must run before the cell shows anything up to
''' date. Each `Paint` catches and discards any exception.
''' </summary>
Friend Class layOddsHeaderCell
    Inherits DataGridViewColumnHeaderCell

    ''' <summary>
    ''' Cached lay book percentage read by `Paint`; `prevBookPerc` holds the value from the previous
    ''' update so repeated identical values cause no repaint.
    ''' </summary>
    Dim bookPerc As Decimal
    Dim prevBookPerc As Decimal

    Dim foreBr As SolidBrush = New SolidBrush(My.Settings.gridInterfaceForeColor)
    Dim fnt3 As Font = New Font("Arial", 8)
    Dim fmt As StringFormat = New StringFormat

    Public Sub updateDisplay()

        Dim tb = CType(DataGridView, StandardGrid).tb
        bookPerc = tb.layBookPerc
        ' Invalidating only on change keeps frequent update calls from forcing a header repaint
        ' every time.
        If bookPerc <> prevBookPerc Then
            DataGridView.InvalidateCell(Me)
        End If
        prevBookPerc = bookPerc

    End Sub

    Protected Overrides Sub Paint(graphics As System.Drawing.Graphics, clipBounds As Rectangle, cellBounds As Rectangle, _
    rowIndex As Integer, dataGridViewElementState As DataGridViewElementStates, _
    value As Object, formattedValue As Object, errorText As String, _
    cellStyle As DataGridViewCellStyle, _
    advancedBorderStyle As DataGridViewAdvancedBorderStyle, _
    paintParts As DataGridViewPaintParts)

        Try

            Dim padding = DataGridView.DefaultCellStyle.Padding
            ' The brush colour is reassigned on each paint so a change to the interface colour
            ' setting shows without recreating the cell.
            foreBr.Color = My.Settings.gridInterfaceForeColor

            ' Insets the text area 2 pixels from the top and trims width and height; for a 100x30
            ' cell at (0,0) this gives (0,2,99,25).
            Dim rct As New Rectangle(cellBounds.X, cellBounds.Y + 2, cellBounds.Width - 1, cellBounds.Height - 5)
            Dim rct2 As New Rectangle(rct.X - 1, rct.Top - 1, rct.Width + 1, rct.Height + 1)

            fmt.Alignment = StringAlignment.Center
            fmt.LineAlignment = StringAlignment.Center

            ' Only the background and border are painted by the base class, so the header's own
            ' text is suppressed and replaced by the percentage below.
            MyBase.Paint(graphics, clipBounds, cellBounds, rowIndex, dataGridViewElementState, _
                value, formattedValue, errorText, cellStyle, _
                advancedBorderStyle, DataGridViewPaintParts.Background Or DataGridViewPaintParts.Border)

            ' A zero percentage leaves the header blank; otherwise 102.4567 is rounded and drawn
            ' as "102.46%".
            If bookPerc <> 0 Then
                graphics.DrawString($"{Math.Round(bookPerc, 2)}%", fnt3, foreBr, rct, fmt)
            End If

        Catch ex As Exception

        End Try

    End Sub

End Class


Friend Class horseNotesCell
    Inherits DataGridViewTextBoxCell

    ''' <summary>
    ''' `notes` holds only the text shown, cut at the first carriage return; `prevNotes` is the last
    ''' shown text used for change detection.
    ''' </summary>
    Dim notes As String
    Dim prevNotes As String
    Dim backBr As SolidBrush = New SolidBrush(My.Settings.gridInterfaceBackColor)
    Dim foreBr As SolidBrush = New SolidBrush(My.Settings.gridInterfaceForeColor)
    Dim fnt As Font = New Font(My.Settings.gridFontName, CSng(My.Settings.gridFontSize * 1.25))
    Dim fmt As StringFormat = New StringFormat

    Public Sub updateDisplay(rowIndex As Integer)

        Dim tb = CType(DataGridView, StandardGrid).tb
        Dim deltaIndex As Integer

        ' With sort order 0 the grid row matches the data index directly; otherwise the sorted
        ' `DefaultView` row's "index" column maps back to the original entry, and `Val` gives 0 if
        ' that text is not numeric.
        If tb.gridSortOrder.SelectedIndex = 0 Then

            deltaIndex = rowIndex
        Else
            deltaIndex = Val(tb.BetsData.DefaultView(rowIndex)("index").ToString)
        End If

        notes = tb.horseNotesText(deltaIndex)
        ' `InStr` is 1-based and returns 0 when no carriage return exists; for "Good form" &
        ' `vbCr` & "more" it returns 10 and `Mid` keeps the first 9 characters.
        Dim idx As Integer = InStr(notes, vbCr)

        If idx <> 0 Then notes = Mid(notes, 1, idx - 1)

        If notes <> prevNotes Then
            DataGridView.InvalidateCell(Me)
        End If
        prevNotes = notes
    End Sub

    ''' <summary>
    ''' Replaces a brush only when its colour no longer matches the setting, so colour changes apply
    ''' on the next paint.
    ''' </summary>
    Private Sub checkColors()
        If backBr.Color <> My.Settings.gridInterfaceBackColor Then
            backBr = New SolidBrush(My.Settings.gridInterfaceBackColor)
        End If
        If foreBr.Color <> My.Settings.gridInterfaceForeColor Then
            foreBr = New SolidBrush(My.Settings.gridInterfaceForeColor)
        End If
    End Sub

    Protected Overrides Sub Paint(graphics As System.Drawing.Graphics, clipBounds As Rectangle, cellBounds As Rectangle, _
    rowIndex As Integer, cellState As DataGridViewElementStates, _
    value As Object, formattedValue As Object, errorText As String, _
    cellStyle As DataGridViewCellStyle, _
    advancedBorderStyle As DataGridViewAdvancedBorderStyle, _
    paintParts As DataGridViewPaintParts)
        Try
            ' Shrinking the height by the divider keeps the fill and outline off the row divider
            ' line.
            cellBounds.Height -= Me.DataGridView.RowTemplate.DividerHeight
            checkColors()
            Dim tb = CType(DataGridView, StandardGrid).tb
            graphics.FillRectangle(backBr, cellBounds)
            fmt.Alignment = StringAlignment.Center
            fmt.LineAlignment = StringAlignment.Center
            ' Draws the cached first line from `updateDisplay`, centred both ways, in a font 1.25
            ' times the grid font size.
            graphics.DrawString(notes, fnt, foreBr, cellBounds, fmt)
            graphics.DrawRectangle(CType(Me.DataGridView, StandardGrid).gridLinePen, cellBounds)

        Catch ex As Exception

        End Try
    End Sub
End Class

Friend Class toteDividendCell
    Inherits DataGridViewTextBoxCell

    ''' <summary>
    ''' Cached values for the three parts: `dividend` in the first part, `dividend1` and
    ''' `dividendStatus` for the second, `dividend2` and `dividendStatus2` for the third; each has a
    ''' previous copy for change detection.
    ''' </summary>
    Dim dividend As Decimal
    Dim prevDividend As String
    Dim dividend1 As Decimal
    Dim prevDividend1 As Decimal
    Dim dividendStatus As Decimal
    Dim prevDividendStatus As Decimal
    Dim dividend2 As Decimal
    Dim prevDividend2 As Decimal
    Dim dividendStatus2 As Byte
    Dim prevDividendStatus2 As Byte

    Public Sub updateDisplay(rowIndex As Integer)
        Dim deltaIndex As Integer
        Dim tb = CType(DataGridView, StandardGrid).tb
        ' Same row-to-data index mapping as the notes cell, depending on the selected sort order.
        If tb.gridSortOrder.SelectedIndex = 0 Then
            deltaIndex = rowIndex
        Else
            deltaIndex = Val(tb.BetsData.DefaultView(rowIndex)("index").ToString)
        End If

        dividend = tb.toteDividend(deltaIndex)
        dividend1 = tb.toteDividend1(deltaIndex)
        dividend2 = tb.toteDividend2(deltaIndex)
        dividendStatus = CType(tb.toteDividendStatus(deltaIndex), Decimal)
        dividendStatus2 = CType(tb.toteDividendStatus2(deltaIndex), Byte)

        ' A change in any of the five cached values invalidates the cell.
        If ((dividend = prevDividend) = False) Or ((dividend1 <> prevDividend1) Or (dividendStatus <> prevDividendStatus) Or (dividend2 <> prevDividend2) Or (dividendStatus2 <> prevDividendStatus2)) Then
            DataGridView.InvalidateCell(Me)
        End If
        prevDividend = dividend
        prevDividend1 = dividend1
        prevDividendStatus = dividendStatus
        prevDividend2 = dividend2
        prevDividendStatus2 = dividendStatus2
    End Sub

    Protected Overrides Sub Paint(graphics As System.Drawing.Graphics, clipBounds As Rectangle, cellBounds As Rectangle, _
    rowIndex As Integer, cellState As DataGridViewElementStates, _
    value As Object, formattedValue As Object, errorText As String, _
    cellStyle As DataGridViewCellStyle, _
    advancedBorderStyle As DataGridViewAdvancedBorderStyle, _
    paintParts As DataGridViewPaintParts)
        Try
            cellBounds.Height -= Me.DataGridView.RowTemplate.DividerHeight

            Dim tb = CType(DataGridView, StandardGrid).tb

            Dim mainTopBrush As SolidBrush = Brushes.White
            Dim mainBottomBrush As SolidBrush = Brushes.Black
            Dim placeTopBrush As SolidBrush = Brushes.White
            Dim placeBottomBrush As SolidBrush = Brushes.Black

            ' Splits the cell into three equal parts; the `Double` width is rounded when converted
            ' to `Integer`, so a 100-pixel cell gives parts at X, X+33 and X+66, each 33 wide.
            Dim totalWidth = cellBounds.Width / 3
            Dim rect = New Rectangle(cellBounds.X, cellBounds.Y, totalWidth, cellBounds.Height)
            Dim rect2 = New Rectangle(rect.Right, rect.Y, rect.Width, rect.Height)
            Dim rect3 = New Rectangle(rect2.Right, rect.Y, rect.Width, rect.Height)
            graphics.FillRectangle(Brushes.White, rect)

            ' Status 0 paints the second part white and status 1 pale green; statuses 2 and 3
            ' paint it pink, turning red or orange when this row index matches the first or second
            ' entry of the sorted lists, with the place list checked last so its match wins.
            Select Case dividendStatus
                Case 0
                    mainTopBrush = Brushes.White
                    mainBottomBrush = Brushes.Black
                Case 1
                    mainTopBrush = Brushes.PaleGreen
                    mainBottomBrush = Brushes.Black
                Case 2, 3
                    mainTopBrush = Brushes.Pink
                    If tb.sortedDividends.Count > 0 AndAlso tb.sortedDividends(0).oddsIndex = rowIndex Then mainTopBrush = Brushes.Red
                    If tb.sortedDividends.Count > 1 AndAlso tb.sortedDividends(1).oddsIndex = rowIndex Then mainTopBrush = Brushes.Orange
                    If tb.sortedDividendsPlace.Count > 0 AndAlso tb.sortedDividendsPlace(0).oddsIndex = rowIndex Then mainTopBrush = Brushes.Red
                    If tb.sortedDividendsPlace.Count > 1 AndAlso tb.sortedDividendsPlace(1).oddsIndex = rowIndex Then mainTopBrush = Brushes.Orange
                    ' The text colour separates the two active statuses: white for 2, blue for 3.
                    If dividendStatus = 2 Then
                        mainBottomBrush = Brushes.White
                    Else
                        mainBottomBrush = Brushes.Blue
                    End If
            End Select
            graphics.FillRectangle(mainTopBrush, rect2)

            ' The third part uses the same colour rules with `dividendStatus2` and the second pair
            ' of sorted lists.
            Select Case dividendStatus2
                Case 0
                    placeTopBrush = Brushes.White
                    placeBottomBrush = Brushes.Black
                Case 1
                    placeTopBrush = Brushes.PaleGreen
                    placeBottomBrush = Brushes.Black
                Case 2, 3
                    placeTopBrush = Brushes.Pink
                    If tb.sortedDividends2.Count > 0 AndAlso tb.sortedDividends2(0).oddsIndex = rowIndex Then placeTopBrush = Brushes.Red
                    If tb.sortedDividends2.Count > 1 AndAlso tb.sortedDividends2(1).oddsIndex = rowIndex Then placeTopBrush = Brushes.Orange
                    If tb.sortedDividendsPlace2.Count > 0 AndAlso tb.sortedDividendsPlace2(0).oddsIndex = rowIndex Then placeTopBrush = Brushes.Red
                    If tb.sortedDividendsPlace2.Count > 1 AndAlso tb.sortedDividendsPlace2(1).oddsIndex = rowIndex Then placeTopBrush = Brushes.Orange
                    If dividendStatus2 = 2 Then
                        placeBottomBrush = Brushes.White
                    Else
                        placeBottomBrush = Brushes.Blue
                    End If
            End Select
            graphics.FillRectangle(placeTopBrush, rect3)


            Dim fmt As StringFormat = New StringFormat
            fmt.Alignment = StringAlignment.Center
            fmt.LineAlignment = StringAlignment.Center

            ' The font is created per paint and released by `Using`; the first part always shows
            ' `dividend` with two decimals.
            Using dividendFont As New Font(My.Settings.gridFontName, CSng(My.Settings.gridFontSize * 1.25))
                graphics.DrawString(FormatNumber(dividend, 2), dividendFont, Brushes.Black, rect, fmt)
                ' The second and third parts show numbers only for status 2 or 3, with three
                ' decimals, so 1.23456 appears as "1.235".
                If dividendStatus = 2 Or dividendStatus = 3 Then graphics.DrawString(FormatNumber(dividend1, 3), dividendFont, CType(mainBottomBrush, Brush), rect2, fmt)
                If dividendStatus2 = 2 Or dividendStatus2 = 3 Then graphics.DrawString(FormatNumber(dividend2, 3), dividendFont, CType(placeBottomBrush, Brush), rect3, fmt)
            End Using
            fmt.Dispose()

            ' Each part gets its own outline in the grid's line pen, drawn after the text so the
            ' borders stay visible.
            graphics.DrawRectangle(CType(Me.DataGridView, StandardGrid).gridLinePen, rect)
            graphics.DrawRectangle(CType(Me.DataGridView, StandardGrid).gridLinePen, rect2)
            graphics.DrawRectangle(CType(Me.DataGridView, StandardGrid).gridLinePen, rect3)

        Catch ex As Exception

        End Try

    End Sub
End Class
