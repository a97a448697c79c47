' Custom DataGridView cells that hand-draw one runner row each: a cloth number, a stall draw, a
' selection name with status and profit figures, a silks image, and a blank spacer. Every cell
' except the spacer follows the same pattern: updateDisplay takes the grid row index, maps it to a
' data row through the owning tab page's sort order, caches the values it shows and invalidates
' itself only when one of them changed. Paint then draws from those cached fields, so
' updateDisplay must run before a repaint will show fresh data. Every cell reaches the data,
' settings and shared grid-line pen through its owning StandardGrid and that grid's tb page.
Imports System.Drawing.Drawing2D

''' <summary>
''' Draws the runner's saddle-cloth number as white text on a maroon block.
''' </summary>
Class saddleClothCell
    Inherits DataGridViewTextBoxCell

    ''' <summary>
    ''' Cached text drawn by Paint; prevRaceCardNo holds the value from the last update so unchanged
    ''' values cause no repaint.
    ''' </summary>
    Private raceCardNo As String
    Private prevRaceCardNo As String

    ''' <summary>
    ''' Refreshes the cached cloth number for a grid row and requests a repaint only if it differs
    ''' from the previous update.
    ''' </summary>
    Public Sub updateDisplay(ByVal rowIndex As Integer)
        Dim tb As betfairTabPage = CType(DataGridView, StandardGrid).tb
        Dim sortedRowIndex As Integer

        ' Sort selection 0 means grid rows match data rows one-to-one; any other sort reads the
        ' data row number from the "index" column of the sorted DefaultView, e.g. grid row 0
        ' showing data row 4 yields 4.
        If tb.gridSortOrder.SelectedIndex = 0 Then
            sortedRowIndex = rowIndex
        Else
            sortedRowIndex = Val(tb.BetsData.DefaultView(rowIndex).Item("index").ToString)
        End If

        ' Runners without metadata, or without the CLOTH_NUMBER_ALPHA key, show an empty string
        ' rather than a stale number.
        If Not IsNothing(tb.marketDetails.runners(sortedRowIndex).metaData) Then
            If tb.marketDetails.runners(sortedRowIndex).metaData.ContainsKey("CLOTH_NUMBER_ALPHA") Then
                raceCardNo = tb.marketDetails.runners(sortedRowIndex).metaData("CLOTH_NUMBER_ALPHA")
            Else
                raceCardNo = ""
            End If
        Else
            raceCardNo = ""

        End If

        If raceCardNo <> prevRaceCardNo Then
            Me.DataGridView.InvalidateCell(Me)

        End If

        prevRaceCardNo = raceCardNo

    End Sub

    Protected Overrides Sub Paint(ByVal graphics As Graphics, ByVal clipBounds As Rectangle, ByVal cellBounds As Rectangle, ByVal rowIndex As Integer, ByVal cellState As DataGridViewElementStates, ByVal value As Object, ByVal formattedValue As Object, ByVal errorText As String, ByVal cellStyle As DataGridViewCellStyle, ByVal advancedBorderStyle As DataGridViewAdvancedBorderStyle, ByVal paintParts As DataGridViewPaintParts)

        Try

            ' Shrinks the painted area so the row divider below the cell stays visible.
            cellBounds.Height -= DataGridView.RowTemplate.DividerHeight
            Dim tb As betfairTabPage = CType(DataGridView, StandardGrid).tb

            graphics.FillRectangle(Brushes.Maroon, cellBounds)

            Dim sf As New StringFormat
            sf.Alignment = StringAlignment.Center
            sf.LineAlignment = StringAlignment.Center

            ' Text is drawn at 1.25 times the configured grid font size, centred both ways in the
            ' cell.
            Using textFont As New Font(My.Settings.gridFontName, CSng(My.Settings.gridFontSize * 1.25), FontStyle.Regular)
                graphics.DrawString(raceCardNo, textFont, Brushes.White, cellBounds, sf)
            End Using
            sf.Dispose()
            ' Any exception while painting ends Paint silently, leaving whatever was already
            ' drawn.
            graphics.DrawRectangle(CType(DataGridView, StandardGrid).gridLinePen, cellBounds)

        Catch ex As Exception

        End Try

    End Sub


End Class

''' <summary>
''' Shows the runner's stall draw, but only when silks are enabled and the market has silks.
''' </summary>
Class stallDrawCell
    Inherits DataGridViewTextBoxCell

    Private stallDraw As String
    Private prevStallDraw As String

    Public Sub updateDisplay(ByVal rowIndex As Integer)
        Dim tb As betfairTabPage = CType(DataGridView, StandardGrid).tb
        Dim sortedRowIndex As Integer

        If tb.gridSortOrder.SelectedIndex = 0 Then
            sortedRowIndex = rowIndex
        Else
            sortedRowIndex = Val(tb.BetsData.DefaultView(rowIndex).Item("index").ToString)
        End If

        ' The value comes from the tab page's stallDraw list, indexed by data row rather than grid
        ' row.
        stallDraw = tb.stallDraw(sortedRowIndex)

        If stallDraw <> prevStallDraw Then
            Me.DataGridView.InvalidateCell(Me)
        End If

        prevStallDraw = stallDraw
    End Sub

    Protected Overrides Sub Paint(ByVal graphics As Graphics, ByVal clipBounds As Rectangle, ByVal cellBounds As Rectangle, ByVal rowIndex As Integer, ByVal cellState As DataGridViewElementStates, ByVal value As Object, ByVal formattedValue As Object, ByVal errorText As String, ByVal cellStyle As DataGridViewCellStyle, ByVal advancedBorderStyle As DataGridViewAdvancedBorderStyle, ByVal paintParts As DataGridViewPaintParts)

        Try

            cellBounds.Height -= DataGridView.RowTemplate.DividerHeight
            Dim tb As betfairTabPage = CType(DataGridView, StandardGrid).tb

            ' When silks are off or absent nothing at all is painted here, not even the background
            ' or grid line.
            If Module1.showSilksPref And tb.hasSilks Then
                graphics.FillRectangle(Brushes.Black, cellBounds)

                Dim sf As New StringFormat
                sf.Alignment = StringAlignment.Center
                sf.LineAlignment = StringAlignment.Center

                Using textFont As New Font(My.Settings.gridFontName, CSng(My.Settings.gridFontSize * 1.25), FontStyle.Regular)
                    graphics.DrawString(stallDraw, textFont, Brushes.White, cellBounds, sf)
                End Using
                sf.Dispose()
                graphics.DrawRectangle(CType(DataGridView, StandardGrid).gridLinePen, cellBounds)
            End If

        Catch ex As Exception

        End Try

    End Sub


End Class


''' <summary>
''' Paints the selection name cell: bet-status background, optional jockey/trainer line, favourite
''' badge, notes icon, a WINNER overlay after settlement and what-if profit figures. Each shown
''' value has a prev twin so updateDisplay can tell whether a repaint is needed.
''' </summary>
Class selectionCell
    Inherits DataGridViewTextBoxCell

    Private betStatus As String
    Private prevBetStatus As String
    Private selec As String
    Private prevSelec As String
    ''' <summary>
    ''' -1 means not among the top three favourites; 1 to 3 give the rank drawn in the badge.
    ''' </summary>
    Private fav As Integer = -1
    Private prevFav As Integer = -1
    Private horseNotesFlag As Boolean
    Private prevHorseNotesFlag As Boolean
    Private jockeyTrainer As String
    Private prevJockeyTrainer As String
    Private futurePosition As Decimal
    Private prevFuturePosition As Decimal
    Private futureIfWin As Decimal
    Private prevFutureIfWin As Decimal
    Private futureIfLose As Decimal
    Private prevFutureIfLose As Decimal
    Private whatIf As Boolean
    Private prevWhatIf As Boolean

    ''' <summary>
    ''' Mouse-over highlight state; set through the hilite property.
    ''' </summary>
    Private hilite_ As Boolean

    Private selecResult As String
    Private prevSelecResult As String
    ''' <summary>
    ''' Semi-transparent green (alpha 150 of 255) so the cell background shows through the WINNER
    ''' text.
    ''' </summary>
    Private winnerColor As Color = Color.FromArgb(CInt(150), CInt(0), CInt(255), CInt(0))
    Private loserColor As Color = Color.FromArgb(CInt(150), CInt(255), CInt(0), CInt(0))

    Public Property hilite() As Boolean
        Get
            Return hilite_
        End Get
        Set(ByVal Value As Boolean)
            ' Invalidating only on a real change keeps mouse movement within the same cell from
            ' forcing repaints.
            If hilite_ <> Value Then
                hilite_ = Value
                Me.DataGridView.InvalidateCell(Me)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Collects every value Paint needs for the row, then compares the whole set with the last
    ''' update and invalidates once if any differs.
    ''' </summary>
    Public Sub updateDisplay(ByVal rowIndex As Integer)

        Try

            Dim tb As betfairTabPage = CType(DataGridView, StandardGrid).tb
            Dim idx As Integer

            If tb.gridSortOrder.SelectedIndex = 0 Then
                idx = rowIndex

            Else
                idx = Val(tb.BetsData.DefaultView(rowIndex).Item("index").ToString)

            End If

            ' BetsData.Rows is indexed with the mapped data row, not the grid row.
            betStatus = tb.BetsData.Rows(idx).Item("BetStatus").ToString
            selec = tb.BetsData.Rows(idx).Item("Selection").ToString

            ' Reset each update so a runner that drops out of the top three loses its badge.
            fav = -1

            If My.Settings.hiliteFavs Then

                ' Checks the three lowest-priced entries in order; a later match overwrites an
                ' earlier one, and an entry with odds of exactly 1000 never earns a badge. For
                ' example, if sortedOdds(1) points at this row with odds 3.5, fav becomes 2.
                If tb.sortedOdds.Count > 0 Then
                    If tb.sortedOdds(0).oddsIndex = idx And tb.sortedOdds(0).odds <> 1000 Then fav = 1
                End If

                If tb.sortedOdds.Count >= 2 Then
                    If tb.sortedOdds(1).oddsIndex = idx And tb.sortedOdds(1).odds <> 1000 Then fav = 2
                End If

                If tb.sortedOdds.Count >= 3 Then
                    If tb.sortedOdds(2).oddsIndex = idx And tb.sortedOdds(2).odds <> 1000 Then fav = 3
                End If

            End If

            ' The settlement lookup key joins selection id and sub-market, e.g. id 123 with
            ' sub-market "A" gives "123_A".
            Dim subMarket As String = tb.BetsData.Rows(idx).Item("selectionId").ToString & "_" & tb.BetsData.Rows(idx).Item("SubMarket").ToString

            ' Live markets read settled results from the exchange API object; historic markets
            ' read them from the current market node.
            If Not tb.historicMarket Then
                selecResult = tb.refreshPricesObj.exchAPI.settledSelecIds.Item(subMarket)

            Else
                selecResult = tb.currentMarketNode.historicSettledSelecs.Item(subMarket)

            End If

            ' Any result text containing WINNER becomes "WINNER", any other text becomes "LOSER",
            ' and no result becomes an empty string, so Paint only compares against these three
            ' values.
            If Not IsNothing(selecResult) Then
                If InStr(selecResult, "WINNER") <> 0 Then
                    selecResult = "WINNER"

                Else
                    selecResult = "LOSER"

                End If

            Else
                selecResult = ""

            End If

            horseNotesFlag = tb.horseNotesFlag(idx)

            ' The combined "jockey/trainer" text is shown only when both names are present; one
            ' missing name blanks the whole line.
            If tb.jockey(idx) <> "" And tb.trainer(idx) <> "" Then
                jockeyTrainer = tb.jockey(idx) & "/" & tb.trainer(idx)

            Else
                jockeyTrainer = ""

            End If

            ' What-if figures are suppressed for place-market views and line markets even when
            ' what-if is switched on.
            whatIf = tb.whatIf And Not tb.showPlaceMarketSelected And Not tb.lineMarket

            ' When what-if is off the three future values keep their last figures; they are not
            ' drawn because whatIf is false.
            If whatIf Then
                futurePosition = tb.futurePosition(idx)
                futureIfWin = tb.futureIfWin(idx)
                futureIfLose = tb.futureIfLose(idx)

            End If


            ' Decimal fields compare by value, so a position moving from 1.50 to 1.51 triggers a
            ' repaint.
            If betStatus <> prevBetStatus Or selec <> prevSelec Or fav <> prevFav Or horseNotesFlag <> prevHorseNotesFlag _
                    Or futurePosition <> prevFuturePosition Or futureIfWin <> prevFutureIfWin Or futureIfLose <> prevFutureIfLose _
                    Or whatIf <> prevWhatIf Or jockeyTrainer <> prevJockeyTrainer Or selecResult <> prevSelecResult Then
                Me.DataGridView.InvalidateCell(Me)

            End If

            ' All prev fields are updated together, after the comparison, so the next call
            ' compares against exactly what was last shown.
            prevBetStatus = betStatus
            prevSelec = selec
            prevFav = fav
            prevHorseNotesFlag = horseNotesFlag
            prevFuturePosition = futurePosition
            prevFutureIfWin = futureIfWin
            prevFutureIfLose = futureIfLose
            prevWhatIf = whatIf
            prevJockeyTrainer = jockeyTrainer
            prevSelecResult = selecResult

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Draws layers in a fixed order: background, WINNER overlay, name, jockey line, badge, notes
    ''' icon, what-if boxes, highlight outline and finally the grid line, so later layers sit on
    ''' top.
    ''' </summary>
    Protected Overrides Sub Paint(ByVal graphics As Graphics, ByVal clipBounds As Rectangle, ByVal cellBounds As Rectangle, ByVal rowIndex As Integer, ByVal cellState As DataGridViewElementStates, ByVal value As Object, ByVal formattedValue As Object, ByVal errorText As String, ByVal cellStyle As DataGridViewCellStyle, ByVal advancedBorderStyle As DataGridViewAdvancedBorderStyle, ByVal paintParts As DataGridViewPaintParts)

        Try

            cellBounds.Height -= DataGridView.RowTemplate.DividerHeight

            Dim tb As betfairTabPage = CType(DataGridView, StandardGrid).tb
            ' These brushes and fonts are created on every paint from the current settings, so
            ' setting changes take effect on the next repaint.
            Dim b1Color As System.Drawing.SolidBrush = New SolidBrush(My.Settings.selecBackColor)
            Dim f1Color As System.Drawing.SolidBrush = New SolidBrush(My.Settings.selecForeColor)
            Dim f4Color As System.Drawing.SolidBrush = New SolidBrush(tb.lightenColor(My.Settings.selecForeColor))
            Dim headerFont As Font = New Font(My.Settings.gridFontName, CSng(My.Settings.gridFontSize))
            Dim largeFont As Font = New Font(My.Settings.gridFontName, CSng(My.Settings.gridFontSize * 1.25))

            Dim sf As New StringFormat
            sf.Alignment = StringAlignment.Center
            sf.LineAlignment = StringAlignment.Center

            ' The cell's bottom is compared against the current clip bottom. Each painted cell
            ' overwrites the grid flag, so the last cell painted decides it.
            If cellBounds.Bottom > graphics.ClipBounds.Bottom Then
                CType(DataGridView, StandardGrid).invalidClipRegion = True
                CType(DataGridView, StandardGrid).startFixClipRegionTimer()

            Else
                CType(DataGridView, StandardGrid).invalidClipRegion = False
            End If

            Dim b2 As Brush
            Dim f1 As Brush

            ' Bet status "1" or "2" turns the cell orange and "3" or "4" red, both with white
            ' text; "0" and any other value use the configured selection colours.
            Select Case betStatus
                Case "0"
                    b2 = b1Color
                    f1 = f1Color

                Case "1", "2"
                    b2 = System.Drawing.Brushes.Orange
                    f1 = System.Drawing.Brushes.White

                Case "3", "4"
                    b2 = System.Drawing.Brushes.Red
                    f1 = System.Drawing.Brushes.White

                Case Else
                    b2 = b1Color
                    f1 = f1Color
            End Select

            ' With solid highlighting the mouse-over highlight replaces the status background with
            ' red; the outline style is drawn near the end instead.
            If hilite_ And My.Settings.gridMouseOverHighlightsSelection And My.Settings.solidSelectionHilite Then
                b2 = Brushes.Red
            End If

            graphics.FillRectangle(b2, cellBounds)


            ' Only a closed market shows a result, and only winners get an overlay; losers are
            ' drawn normally.
            If tb.marketClosed Then

                If selecResult <> "" Then
                    If selecResult = "WINNER" Then
                        ' Drawn before the name, so the selection text stays readable on top of
                        ' the stretched WINNER text.
                        fillTextRect(graphics, selecResult, "Arial", cellBounds.X, cellBounds.Y, cellBounds.Width, cellBounds.Height, winnerColor)

                    End If
                End If
            End If

            Using selecFont As New Font(My.Settings.gridFontName, CSng(My.Settings.gridFontSize * 1.25), FontStyle.Bold)
                graphics.DrawString(selec, selecFont, f1, cellBounds)
            End Using


            If My.Settings.showJockeyOnGrid Then
                ' The jockey/trainer text occupies the lower half of the cell in a smaller font
                ' (0.875 times the grid size), under the bold name.
                Dim leftCellBounds As New Rectangle(cellBounds.X, cellBounds.Y + (cellBounds.Height / 2), cellBounds.Width, cellBounds.Height / 2)

                Using jtFont As New Font(My.Settings.gridFontName, CSng(My.Settings.gridFontSize * 0.875), FontStyle.Regular)
                    graphics.DrawString(jockeyTrainer, jtFont, f4Color, leftCellBounds)
                End Using

            End If

            If My.Settings.hiliteFavs Then

                ' The favourite badge is a 15 by 15 square in the top-right corner, green for 1,
                ' orange for 2 and red for 3.
                Dim favRect As New Rectangle(cellBounds.Right - 15, cellBounds.Y, 15, 15)

                Select Case fav
                    Case 1
                        graphics.FillRectangle(System.Drawing.Brushes.Lime, favRect)
                        graphics.DrawString("1", headerFont, System.Drawing.Brushes.White, favRect, sf)

                    Case 2
                        graphics.FillRectangle(System.Drawing.Brushes.Orange, favRect)
                        graphics.DrawString("2", headerFont, System.Drawing.Brushes.White, favRect, sf)

                    Case 3
                        graphics.FillRectangle(System.Drawing.Brushes.Red, favRect)
                        graphics.DrawString("3", headerFont, System.Drawing.Brushes.White, favRect, sf)

                End Select

            End If


            If horseNotesFlag Then
                ' The notes icon sits just left of the favourite badge, 30 pixels in from the
                ' right edge, so the two never overlap.
                Dim notesRect As New Rectangle(cellBounds.Right - 30, cellBounds.Y + 2, 10, 10)

                graphics.DrawImage(CType(DataGridView, StandardGrid).tb.notesIcon, notesRect)

            End If

            If whatIf Then
                Dim wiFormat As New StringFormat
                wiFormat.Alignment = StringAlignment.Far

                ' With a single winner one box shows the position; with several winners two
                ' stacked boxes show profit if this runner wins (upper) and if it loses (lower).
                ' Each box is 80 pixels wide and one large-font line high at the bottom-right.
                If CType(DataGridView, StandardGrid).tb.numberOfWinners = 1 Then
                    Dim posBounds As New Rectangle(cellBounds.Right - 80, cellBounds.Bottom - largeFont.Height, 80, largeFont.Height)

                    graphics.FillRectangle(Brushes.Black, posBounds)

                    ' Zero and positive amounts are green, negative ones red; Format gives two
                    ' decimals, so -2.5 shows as the currency symbol followed by -2.50.
                    If futurePosition >= CDec(0) Then
                        graphics.DrawString(Module1.currencySymbol & Format(futurePosition, "0.00"), largeFont, Brushes.Lime, posBounds, wiFormat)

                    Else
                        graphics.DrawString(Module1.currencySymbol & Format(futurePosition, "0.00"), largeFont, Brushes.Red, posBounds, wiFormat)

                    End If

                Else
                    Dim winBounds As New Rectangle(cellBounds.Right - 80, cellBounds.Bottom - largeFont.Height * 2, 80, largeFont.Height)
                    Dim loseBounds As New Rectangle(cellBounds.Right - 80, cellBounds.Bottom - largeFont.Height, 80, largeFont.Height)

                    graphics.FillRectangle(Brushes.Black, winBounds)
                    graphics.FillRectangle(Brushes.Black, loseBounds)

                    If futureIfWin >= CDec(0) Then
                        graphics.DrawString(Module1.currencySymbol & Format(futureIfWin, "0.00"), largeFont, Brushes.Lime, winBounds, wiFormat)

                    Else
                        graphics.DrawString(Module1.currencySymbol & Format(futureIfWin, "0.00"), largeFont, Brushes.Red, winBounds, wiFormat)

                    End If

                    If futureIfLose >= CDec(0) Then
                        graphics.DrawString(Module1.currencySymbol & Format(futureIfLose, "0.00"), largeFont, Brushes.Lime, loseBounds, wiFormat)

                    Else
                        graphics.DrawString(Module1.currencySymbol & Format(futureIfLose, "0.00"), largeFont, Brushes.Red, loseBounds, wiFormat)

                    End If

                End If

                wiFormat.Dispose()
            End If

            If hilite_ And My.Settings.gridMouseOverHighlightsSelection And Not My.Settings.solidSelectionHilite Then
                ' The outline is inset 2 pixels so it sits inside the grid line drawn next.
                Dim innerBounds As New Rectangle(cellBounds.X + 2, cellBounds.Y + 2, cellBounds.Width - 3, cellBounds.Height - 3)
                Using hilitePen As New Pen(Color.Red, 2)
                    graphics.DrawRectangle(hilitePen, innerBounds)
                End Using
            End If

            graphics.DrawRectangle(CType(DataGridView, StandardGrid).gridLinePen, cellBounds)

            b1Color.Dispose()
            f1Color.Dispose()
            f4Color.Dispose()
            headerFont.Dispose()
            largeFont.Dispose()
            sf.Dispose()

        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Draws text stretched to fill the cell rectangle less an 8-pixel margin on every side, e.g. a
    ''' 100 by 40 cell gives an 84 by 24 target.
    ''' </summary>
    Private Sub fillTextRect(ByVal g As Graphics, ByVal t As String, ByVal fontName As String, ByVal x As Integer, ByVal y As Integer, ByVal w As Integer, ByVal h As Integer, ByVal c As Color)
        Dim r As New Rectangle(x + 8, y + 8, w - 16, h - 16)

        ' The font is used only for its family; the path below is built with the rectangle height
        ' as its em size.
        Dim f As New Font(fontName, r.Height, FontStyle.Bold, GraphicsUnit.Pixel)
        Dim sf As New StringFormat
        sf.Alignment = StringAlignment.Center
        sf.LineAlignment = StringAlignment.Center

        '' Convert string to path, devices units should be pixels
        Dim path As New GraphicsPath
        ' The path is laid out at the origin, so its real position and size come only from the
        ' measured bounds.
        path.AddString(t, f.FontFamily, FontStyle.Bold, r.Height, New PointF, sf)

        '' Get right bounds for path. Path moves to graphicsunit of passed graphic
        Dim pathRect As RectangleF = path.GetBounds()

        '' Create parallelogram for region of text
        ' 0------1
        ' |      |
        ' |      |
        ' 3------2
        Dim PointsPara As PointF() = _
                New PointF() { _
                        New PointF(CType(r.Left, Single), CType(r.Top, Single)), _
                        New PointF(CType(r.Right, Single), CType(r.Top, Single)), _
                        New PointF(CType(r.Left, Single), CType(r.Bottom, Single))}

        ' A matrix built from a source rectangle and three destination points maps the path bounds
        ' onto the target exactly, stretching width and height independently to fit.
        Dim matrix As New Matrix(pathRect, PointsPara)
        g.Transform = matrix
        ' Antialiasing is switched on here and stays on for whatever Paint draws after this call.
        g.SmoothingMode = SmoothingMode.AntiAlias
        Using fillBrush As New SolidBrush(c)
            g.FillPath(fillBrush, path)
        End Using

        Using outlinePen As New Pen(c)
            g.DrawPath(outlinePen, path)
        End Using

        ' Clears the stretching transform so the name and other layers painted afterwards are not
        ' distorted.
        g.ResetTransform()
        matrix.Dispose()
        path.Dispose()
        sf.Dispose()
        f.Dispose()

    End Sub

End Class

''' <summary>
''' Paints the runner's silks image, or a plain block where the image is missing, over the interface
''' background colour.
''' </summary>
Class silksCell
    Inherits DataGridViewTextBoxCell

    ''' <summary>
    ''' prevIdx starts at 0, so a cell whose first data index is 0 is not invalidated by its first
    ''' update.
    ''' </summary>
    Private idx As Integer
    Private prevIdx As Integer
    ''' <summary>
    ''' Kept for the cell's lifetime; checkColors updates its colour instead of creating a new brush
    ''' for each paint.
    ''' </summary>
    Private bBrush As New SolidBrush(My.Settings.gridInterfaceBackColor)

    Private Sub checkColors()
        If bBrush.Color <> My.Settings.gridInterfaceBackColor Then
            bBrush.Color = My.Settings.gridInterfaceBackColor

        End If

    End Sub

    Public Sub updateDisplay(ByVal rowIndex As Integer)
        Dim tb As betfairTabPage = CType(DataGridView, StandardGrid).tb
        Dim sortedRowIndex As Integer

        If tb.gridSortOrder.SelectedIndex = 0 Then
            sortedRowIndex = rowIndex

        Else
            sortedRowIndex = Val(tb.BetsData.DefaultView(rowIndex).Item("index").ToString)

        End If

        ' The data row found through the sort order is read again for its own "index" value, and
        ' that value decides whether the cell needs repainting.
        idx = tb.BetsData.Rows.Item(sortedRowIndex).Item("index")

        If idx <> prevIdx Then
            Me.DataGridView.InvalidateCell(Me)

        End If

        prevIdx = idx

    End Sub

    Protected Overrides Sub Paint(ByVal graphics As Graphics, ByVal clipBounds As Rectangle, ByVal cellBounds As Rectangle, ByVal rowIndex As Integer, ByVal cellState As DataGridViewElementStates, ByVal value As Object, ByVal formattedValue As Object, ByVal errorText As String, ByVal cellStyle As DataGridViewCellStyle, ByVal advancedBorderStyle As DataGridViewAdvancedBorderStyle, ByVal paintParts As DataGridViewPaintParts)

        Try

            cellBounds.Height -= DataGridView.RowTemplate.DividerHeight
            ' Picks up a changed background colour setting before the fill below.
            checkColors()

            Dim tb As betfairTabPage = CType(DataGridView, StandardGrid).tb
            Dim adjustedBounds As Rectangle

            graphics.FillRectangle(bBrush, cellBounds)

            If Module1.showSilksPref And tb.hasSilks Then
                Try
                    If Not IsNothing(tb.refreshSilksObj) Then
                        ' Scans every silks entry and draws each one whose selection id matches
                        ' this row; the row's id is read from BetsData.Rows when unsorted or from
                        ' the sorted DefaultView otherwise.
                        For x As Integer = 0 To tb.refreshSilksObj.selecId.Length - 1
                            Dim selecId As Integer
                            If CType(tb.gridSortOrder, ComboBox).SelectedIndex = 0 Then
                                selecId = Val(tb.BetsData.Rows(rowIndex).Item("selectionId").ToString)

                            Else
                                selecId = Val(tb.BetsData.DefaultView(rowIndex).Item("selectionId").ToString)

                            End If

                            If tb.refreshSilksObj.selecId(x) = selecId Then

                                ' Stretched images fill the whole cell; otherwise the image is
                                ' drawn at a fixed 26 by 21 size, offset 8 pixels right and 6
                                ' down.
                                If My.Settings.stretchSilksImage Then
                                    adjustedBounds = New Rectangle(cellBounds.X, cellBounds.Y, cellBounds.Width, cellBounds.Height)

                                Else
                                    adjustedBounds = New Rectangle(cellBounds.X + 8, cellBounds.Y + 6, 26, 21)

                                End If

                                If Not IsNothing(tb.refreshSilksObj.silkImage(x)) Then
                                    graphics.DrawImage(tb.refreshSilksObj.silkImage(x), adjustedBounds)

                                Else
                                    Using backBrush As New SolidBrush(cellStyle.BackColor)
                                        graphics.FillRectangle(backBrush, adjustedBounds)
                                    End Using

                                End If

                            End If

                        Next
                    End If

                Catch ex As Exception

                End Try

            End If

            graphics.DrawRectangle(CType(DataGridView, StandardGrid).gridLinePen, cellBounds)

        Catch ex As Exception

        End Try

    End Sub

End Class

''' <summary>
''' An empty cell that only paints its style background and the grid line, used to separate columns.
''' </summary>
Class spacerCell
    Inherits DataGridViewTextBoxCell

    Protected Overrides Sub Paint(ByVal graphics As Graphics, ByVal clipBounds As Rectangle, ByVal cellBounds As Rectangle, ByVal rowIndex As Integer, ByVal cellState As DataGridViewElementStates, ByVal value As Object, ByVal formattedValue As Object, ByVal errorText As String, ByVal cellStyle As DataGridViewCellStyle, ByVal advancedBorderStyle As DataGridViewAdvancedBorderStyle, ByVal paintParts As DataGridViewPaintParts)

        Try

            ' The divider height is removed here as in the other cells, so spacer outlines line up
            ' with their neighbours.
            cellBounds.Height -= DataGridView.RowTemplate.DividerHeight

            Using backBrush As New SolidBrush(cellStyle.BackColor)
                graphics.FillRectangle(backBrush, cellBounds)
            End Using
            graphics.DrawRectangle(CType(DataGridView, StandardGrid).gridLinePen, cellBounds)

        Catch ex As Exception

        End Try

    End Sub

End Class
