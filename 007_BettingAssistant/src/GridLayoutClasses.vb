''' <summary>
''' Custom DataGridView cells draw a betting grid's lay-price columns, an auto-bet marker, a
''' conditional-bet marker and a reverse-bet tick box. The grid calls each stateful cell's
''' updateDisplay with a displayed row index. The cell maps that index to a BetsData row, reads the
''' current values, compares them with the values saved on the last call, and invalidates itself
''' only when something changed. Paint then draws from those cached fields, not from the cell value.
''' layOddsCell also runs two timers, one that ends the yellow last-traded flash and one that
''' animates a click marker, and both hand their work back to the UI thread through MainForm.Invoke.
''' </summary>
Class layOddsCell
    Inherits DataGridViewTextBoxCell
    ''' <summary>
    ''' Column number of this cell among the lay-price columns, expected to be 1 to 3. It builds the
    ''' "Lay Odds n" field name, and minus one it indexes the three-element arrays below.
    ''' </summary>
    Public oddsCol As Byte
    Private hilite_ As Boolean
    Private vBetType As String
    Private prevVBetType As String
    ''' <summary>
    ''' Two-character codes cut from the row's "virtualBet" string, one slot per price column,
    ''' tested in Paint against "B1" and "B2".
    ''' </summary>
    Private virtualBetType(2) As String
    Private cmBrush As New SolidBrush(Color.FromArgb(90, 255, 255, 0))
    Private hiliteClickBrush As New SolidBrush(Color.FromArgb(120, 255, 255, 0))
    ''' <summary>
    ''' Flags for each column marking an unmatched bet at that price. Only the slot for oddsCol is
    ''' compared with the previous value and drawn.
    ''' </summary>
    Private unmatchedAtOdds(2) As Boolean
    Private prevUnmatchedAtOdds(2) As Boolean
    Private reverseBet As Boolean
    Private prevReverseBet As Boolean
    Private odds As Decimal
    Private moneyAvail As Decimal
    Private prevOdds As Decimal
    Private prevMoneyAvail As Decimal
    Private flashLastMatched As Boolean
    Private prevFlashLastMatched As Boolean
    Private hiliteClicked As Boolean
    Private prevHiliteClicked As Boolean
    ''' <summary>
    ''' Measures time since the last click flash started, and hiliteClickInPlayDelay holds the
    ''' length of the animation in seconds.
    ''' </summary>
    Private hiliteClickSW As New Stopwatch
    Private hiliteClickInPlayDelay As Integer
    ''' <summary>
    ''' System.Timers.Timer raises Elapsed on a pool thread, which is why its handler marshals
    ''' through MainForm.Invoke before touching cell state.
    ''' </summary>
    Private WithEvents flashTimer As New System.Timers.Timer
    Private WithEvents clickFlashTimer As System.Threading.Timer
    Private foreBr As New SolidBrush(My.Settings.gridInterfaceForeColor)

    ''' <summary>
    ''' Refreshes the cached values for one row and repaints only on change. A call with
    ''' flashClicked set also starts the click animation, which lasts inPlayDelay seconds.
    ''' </summary>
    Public Sub updateDisplay(rowIndex As Integer, Optional flashClicked As Boolean = False, Optional inPlayDelay As Integer = 0)
        Dim tb As betfairTabPage = DirectCast(Me.DataGridView, StandardGrid).tb
        Dim ind As Integer
        Dim i As Byte
        Dim unmatched(2) As Boolean
        Dim altKey As Boolean = ((Control.ModifierKeys And Keys.Alt) = Keys.Alt)

        If flashClicked Then
            ' Once set, hiliteClicked stays True until clickFlashTimerElapsed clears it through
            ' invalidateMe, however many updates come in between.
            hiliteClicked = True
        End If

        ' With sort index 0 the displayed row is the data row. Otherwise the view's "index" column
        ' gives it, so displayed row 3 whose "index" is 7 reads BetsData.Rows(7).
        If tb.gridSortOrder.SelectedIndex = 0 Then
            ind = rowIndex
        Else
            ind = Val(tb.BetsData.DefaultView(rowIndex).Item("index").ToString)
        End If

        If My.Settings.hiliteCrossMatching And tb.isCrossMatched And My.Settings.crossMatching Then
            vBetType = tb.BetsData.Rows(ind).Item("virtualBet").ToString
            ' Mid is 1-based, so the three codes are characters 7-8, 9-10 and 11-12. When the
            ' condition is false, vBetType and the codes keep their last values.
            virtualBetType(0) = Mid(vBetType, 7, 2)
            virtualBetType(1) = Mid(vBetType, 9, 2)
            virtualBetType(2) = Mid(vBetType, 11, 2)
        End If

        ' When this setting is off, unmatched stays all False, and the copy loop below clears
        ' every flag.
        If My.Settings.hiliteGridUnmatchedOdds Then
            tb.getUnmatchedAt(ind, "Lay", unmatched)
        End If

        For i = 0 To 2
            unmatchedAtOdds(i) = unmatched(i)
        Next

        reverseBet = tb.BetsData.Rows(ind).Item("Reverse bet")
        ' Holding Alt shows reverse colours while gridAltReverseOdds is on. The change appears on
        ' the next updateDisplay call after the key is pressed.
        If altKey And My.Settings.gridAltReverseOdds Then reverseBet = True

        odds = tb.getOdds(tb.BetsData.Rows(ind).Item("Lay Odds " & oddsCol.ToString).ToString)
        ' True only when this cell's price equals the row's last traded price, the row's
        ' gridLastTradedIncrease flag is set, and flashing is enabled.
        flashLastMatched = (odds = tb.gridLastTradedPrice(ind) And tb.gridLastTradedIncrease(ind) And My.Settings.gridFlashLastPriceMatched)
        moneyAvail = tb.getMoneyAvailable(tb.BetsData.Rows(ind).Item("Lay Odds " & oddsCol.ToString).ToString)

        ' flashLastMatched and hiliteClicked also appear on their own, not just compared with
        ' their previous values. While either is True every call repaints, which keeps the flash
        ' and the pie animation moving.
        If vBetType <> prevVBetType Or unmatchedAtOdds(oddsCol - 1) <> prevUnmatchedAtOdds(oddsCol - 1) _
            Or reverseBet <> prevReverseBet Or odds <> prevOdds Or moneyAvail <> prevMoneyAvail _
            Or flashLastMatched <> prevFlashLastMatched Or flashLastMatched _
            Or hiliteClicked <> prevHiliteClicked Or hiliteClicked Then

            If flashLastMatched Then
                ' One-shot of 100 ms, because the Elapsed handler disables the timer. The yellow
                ' shows until about 100 ms after the last update that set the flag.
                flashTimer.Interval = 100
                flashTimer.Enabled = True
            End If

            If flashClicked Then
                hiliteClickSW.Reset()
                hiliteClickSW.Start()
                hiliteClickInPlayDelay = inPlayDelay
                ' Any running click timer is disposed before a new one is made, so a second click
                ' restarts the animation and two timers never drive one cell.
                If Not IsNothing(clickFlashTimer) Then clickFlashTimer.Dispose()
                ' First tick after 100 ms, then every 100 ms, so the pie advances about ten times
                ' a second.
                clickFlashTimer = New System.Threading.Timer(AddressOf clickFlashTimerElapsed, Nothing, 100, 100)
            End If

            Me.DataGridView.InvalidateCell(Me)
        End If
        ' Previous values are saved on every call, whether or not a repaint was requested, so the
        ' next comparison is against this call.
        prevVBetType = vBetType
        prevUnmatchedAtOdds(oddsCol - 1) = unmatchedAtOdds(oddsCol - 1)
        prevReverseBet = reverseBet
        prevOdds = odds
        prevMoneyAvail = moneyAvail
        prevFlashLastMatched = flashLastMatched
        prevHiliteClicked = hiliteClicked
    End Sub

    Public Property hilite As Boolean
        Get
            Return hilite_
        End Get
        Set(value As Boolean)
            ' Invalidates only on a real change, so setting the same value again costs no repaint.
            If hilite_ <> value Then
                hilite_ = value
                Me.DataGridView.InvalidateCell(Me)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Rebuilds the foreground brush when the colour setting has changed since the brush was
    ''' created.
    ''' </summary>
    Private Sub checkColors()
        If foreBr.Color <> My.Settings.gridInterfaceForeColor Then
            foreBr = New SolidBrush(My.Settings.gridInterfaceForeColor)
        End If
    End Sub

    ''' <summary>
    ''' Draws only from the fields cached by updateDisplay. value and formattedValue are not used.
    ''' </summary>
    Protected Overrides Sub Paint(graphics As System.Drawing.Graphics, clipBounds As System.Drawing.Rectangle, cellBounds As System.Drawing.Rectangle, rowIndex As Integer, cellState As System.Windows.Forms.DataGridViewElementStates, value As Object, formattedValue As Object, errorText As String, cellStyle As System.Windows.Forms.DataGridViewCellStyle, advancedBorderStyle As System.Windows.Forms.DataGridViewAdvancedBorderStyle, paintParts As System.Windows.Forms.DataGridViewPaintParts)
        Try
            ' Removes the row divider height so the fill and border stop above the divider.
            cellBounds.Height = cellBounds.Height - Me.DataGridView.RowTemplate.DividerHeight
            checkColors()
            Dim backgndPen As New Pen(Color.FromArgb(102, 102, 102))
            Dim oddsBr1, oddsBr2, oddsBr3, oddsBr4 As SolidBrush
            Dim rX As Rectangle, r1, r2 As Rectangle
            Dim tb As betfairTabPage = DirectCast(Me.DataGridView, StandardGrid).tb
            Dim backBr As New SolidBrush(My.Settings.backOddsColor)
            Dim layBr As New SolidBrush(My.Settings.layOddsColor)
            Dim fnt As New Font(My.Settings.gridFontName, My.Settings.gridFontSize)
            Dim fnt3 As New Font(My.Settings.gridFontName, CSng(My.Settings.gridFontSize * 1.25), FontStyle.Bold)
            Dim format As New StringFormat
            Dim bodsBr As SolidBrush = Nothing
            Dim hiliteCrossAreaPen As Pen
            Dim crossMrect As Rectangle
            Dim hubCrossMatched As Boolean = My.Settings.hiliteCrossMatching And tb.isCrossMatched And My.Settings.crossMatching

            format.Alignment = StringAlignment.Center
            format.LineAlignment = StringAlignment.Center

            ' With shading, column 1 uses the base colour, column 2 a once-lightened copy and
            ' column 3 a twice-lightened copy. Back colours are used for reverse bets.
            If My.Settings.backLayPricesShaded Then
                oddsBr1 = New SolidBrush(tb.lightenColor(layBr.Color))
                oddsBr2 = New SolidBrush(tb.lightenColor(oddsBr1.Color))
                oddsBr3 = New SolidBrush(tb.lightenColor(backBr.Color))
                oddsBr4 = New SolidBrush(tb.lightenColor(oddsBr3.Color))
            Else
                oddsBr1 = layBr
                oddsBr2 = layBr
                oddsBr3 = backBr
                oddsBr4 = backBr
            End If

            ' The 3D effect insets the fill by one pixel on each side to leave room for the border
            ' and shadow lines.
            If My.Settings.pricesGrid3DEffect Then
                rX = New Rectangle(cellBounds.X + 1, cellBounds.Top + 1, cellBounds.Width - 2, cellBounds.Height - 2)
            Else
                rX = New Rectangle(cellBounds.X, cellBounds.Top, cellBounds.Width, cellBounds.Height)
            End If

            ' Splits the area into a price half and a money half. With rX.Height 40, r1 is 20 high
            ' and r2 starts 20 lower; r1 then moves down 2 pixels without shrinking.
            r1 = New Rectangle(rX.X, rX.Y, rX.Width, rX.Height / 2)
            r2 = New Rectangle(r1.X, r1.Y + r1.Height, r1.Width, r1.Height)
            r1 = New Rectangle(r1.X, r1.Y + 2, r1.Width, r1.Height)

            If Not reverseBet Then
                Select Case oddsCol
                    Case 3
                        bodsBr = oddsBr2
                    Case 2
                        bodsBr = oddsBr1
                    Case 1
                        bodsBr = layBr
                End Select
                hiliteCrossAreaPen = New Pen(Color.FromArgb(177, 78, 158))
            Else
                Select Case oddsCol
                    Case 3
                        bodsBr = oddsBr4
                    Case 2
                        bodsBr = oddsBr3
                    Case 1
                        bodsBr = backBr
                End Select
                hiliteCrossAreaPen = New Pen(Color.FromArgb(113, 139, 192))
            End If


            ' A last-traded flash replaces the column colour with solid yellow for the whole cell.
            If flashLastMatched Then
                bodsBr = New SolidBrush(Color.Yellow)
            End If

            graphics.FillRectangle(bodsBr, rX)

            If My.Settings.pricesGrid3DEffect Then
                graphics.DrawRectangle(backgndPen, rX)
                ' Shadow lines along the right and bottom edges, purple for normal bets and blue
                ' for reverse bets.
                graphics.DrawLine(hiliteCrossAreaPen, rX.X + rX.Width - 1, rX.Y + 1, rX.X + rX.Width - 1, rX.Y + rX.Height - 1)
                graphics.DrawLine(hiliteCrossAreaPen, rX.X + 1, rX.Y + rX.Height - 1, rX.X + rX.Width - 1, rX.Y + rX.Height - 1)
            End If

            ' A zero price leaves the cell as background only, and money is drawn only when a
            ' price is present.
            If odds <> 0 Then
                graphics.DrawString(odds, fnt3, foreBr, r1, format)
                If hubCrossMatched Then
                    ' The translucent yellow (alpha 90) overlay is painted on top of the text.
                    ' "B1" shades both halves, while "B2" shades only the money half.
                    If virtualBetType(oddsCol - 1) = "B1" Then
                        crossMrect = New Rectangle(r1.X + 1, r1.Y, r1.Width - 2, r1.Height - 1)
                        graphics.FillRectangle(cmBrush, crossMrect)
                    End If
                End If
                If moneyAvail <> 0 Then
                    ' Red money text marks an unmatched bet of the user's at this price.
                    If (unmatchedAtOdds(oddsCol - 1)) Then
                        graphics.DrawString(currencySymbol & moneyAvail, fnt, Brushes.Red, r2, format)
                    Else
                        graphics.DrawString(currencySymbol & moneyAvail, fnt, foreBr, r2, format)
                    End If
                    If hubCrossMatched Then
                        If virtualBetType(oddsCol - 1) = "B1" Or virtualBetType(oddsCol - 1) = "B2" Then
                            crossMrect = New Rectangle(r2.X + 1, r2.Y + 1, r2.Width - 2, r2.Height - 2)
                            graphics.FillRectangle(cmBrush, crossMrect)
                        End If
                    End If
                End If
            End If

            If hilite_ Then
                ' The red highlight frame sits 2 pixels inside the filled area.
                rX = New Rectangle(rX.X + 2, rX.Y + 2, rX.Width - 3, rX.Height - 3)
                Using hilitePen As New Pen(Color.Red, 2)
                    graphics.DrawRectangle(hilitePen, rX)
                End Using
            End If

            ' The grid line is drawn after the fill and highlight so it stays visible on top.
            graphics.DrawRectangle(DirectCast(Me.DataGridView, StandardGrid).gridLinePen, cellBounds)

            ' With no delay, a full translucent circle is drawn. With a delay, a pie sweeps
            ' clockwise from 12 o'clock (270°) over the circle. For a 5 s delay at 2000 ms the
            ' fraction is 0.4, giving 144°, and the overlap looks darker.
            If hiliteClicked Then
                Dim hiliteCrosshairRct As New Rectangle(cellBounds.X + 5, cellBounds.Y + 5, cellBounds.Width - 10, cellBounds.Height - 10)
                If hiliteClickInPlayDelay = 0 Then
                    graphics.FillEllipse(hiliteClickBrush, hiliteCrosshairRct)
                Else
                    Dim elapsed As Long = hiliteClickSW.ElapsedMilliseconds
                    If elapsed < hiliteClickInPlayDelay * 1000 Then
                        Dim pieProportion As Double = elapsed / (hiliteClickInPlayDelay * 1000)
                        graphics.FillPie(hiliteClickBrush, hiliteCrosshairRct, 270, 360 * pieProportion)
                    End If
                    graphics.FillEllipse(hiliteClickBrush, hiliteCrosshairRct)
                End If
            End If
            backgndPen.Dispose()
            hiliteCrossAreaPen.Dispose()
            bodsBr.Dispose()
            oddsBr1.Dispose()
            oddsBr2.Dispose()
            oddsBr3.Dispose()
            oddsBr4.Dispose()
            backBr.Dispose()
            layBr.Dispose()
            fnt.Dispose()
            fnt3.Dispose()
            format.Dispose()
        Catch ex As Exception
            ' Exceptions are logged and not rethrown, so a failed cell paint does not stop the
            ' grid painting the rest.
            logDiagnostic(Nothing, ex.ToString, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Signature passed to MainForm.Invoke. The two flags say which state invalidateMe should
    ''' clear.
    ''' </summary>
    Private Delegate Sub invalidateMeDeleg(flashLastMatched_ As Boolean, hiliteClicked_ As Boolean)

    ''' <summary>
    ''' Disabling the timer makes it one-shot. (True, False) clears only the flash flag on the UI
    ''' thread. Exceptions are swallowed.
    ''' </summary>
    Private Sub flashTimer_Elapsed(sender As Object, e As System.Timers.ElapsedEventArgs) Handles flashTimer.Elapsed
        Try
            flashTimer.Enabled = False
            Dim i As New invalidateMeDeleg(AddressOf invalidateMe)
            Dim o(1) As Object
            o(0) = True
            o(1) = False
            MainForm.Invoke(i, o)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Runs on the UI thread. It clears only the requested flags and repaints if the cell still
    ''' belongs to a grid.
    ''' </summary>
    Private Sub invalidateMe(flashLastMatched_ As Boolean, hiliteClicked_ As Boolean)
        Try
            If flashLastMatched_ Then flashLastMatched = False
            If hiliteClicked_ Then hiliteClicked = False
            If Not IsNothing(Me.DataGridView) Then
                Me.DataGridView.InvalidateCell(Me)
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Called every 100 ms on a pool thread. Before the delay has passed it sends (False, False),
    ''' which just repaints to grow the pie. Once elapsed reaches delay×1000 ms it stops the
    ''' stopwatch, disposes the timer and clears hiliteClicked. With a delay of 0 the first tick
    ''' ends the marker, so it shows for about 100 ms.
    ''' </summary>
    Private Sub clickFlashTimerElapsed(state As Object)
        Try
            Dim elapsed As Long = hiliteClickSW.ElapsedMilliseconds
            Dim i As New invalidateMeDeleg(AddressOf invalidateMe)
            Dim o(1) As Object

            If elapsed >= hiliteClickInPlayDelay * 1000 Then
                hiliteClickSW.Stop()
                clickFlashTimer.Dispose()
                o(0) = False
                o(1) = True
            Else
                o(0) = False
                o(1) = False
            End If

            MainForm.Invoke(i, o)
        Catch ex As Exception
        End Try
    End Sub

End Class

''' <summary>
''' Stateless cell that draws an "A" in an ellipse on every paint, with colours and font read fresh
''' from settings.
''' </summary>
Class autoBetCell
    Inherits DataGridViewTextBoxCell

    Protected Overrides Sub Paint(graphics As Graphics, clipBounds As Rectangle, cellBounds As Rectangle, rowIndex As Integer, cellState As DataGridViewElementStates, value As Object, formattedValue As Object, errorText As String, cellStyle As DataGridViewCellStyle, advancedBorderStyle As DataGridViewAdvancedBorderStyle, paintParts As DataGridViewPaintParts)
        cellBounds.Height = cellBounds.Height - Me.DataGridView.RowTemplate.DividerHeight
        Dim backBr As New SolidBrush(My.Settings.selecBackColor)
        Dim foreBr As New SolidBrush(My.Settings.selecForeColor)
        Dim fnt3 As New Font(My.Settings.gridFontName, My.Settings.gridFontSize * 1.25)
        Dim fmt As New StringFormat
        Dim rct As Rectangle

        fmt.Alignment = StringAlignment.Center
        fmt.LineAlignment = StringAlignment.Center

        ' The ellipse spans the full width and is inset 8 pixels at top and bottom.
        rct = New Rectangle(cellBounds.X, cellBounds.Y + 8, cellBounds.Width, cellBounds.Height - 16)
        graphics.FillRectangle(backBr, cellBounds)
        graphics.FillEllipse(foreBr, rct)
        ' The letter is drawn with the background brush, so it looks cut out of the ellipse.
        graphics.DrawString("A", fnt3, backBr, cellBounds, fmt)
        graphics.DrawRectangle(DirectCast(Me.DataGridView, StandardGrid).gridLinePen, cellBounds)
        backBr.Dispose()
        foreBr.Dispose()
        fnt3.Dispose()
        fmt.Dispose()
    End Sub

End Class

''' <summary>
''' Shows a red "C" marker, with the background switched to the selection colour while the row's
''' stop loss is active.
''' </summary>
Class conditionalBetCell
    Inherits DataGridViewTextBoxCell
    Private stopLActive As Boolean = False
    Private prevStopLActive As Boolean = False
    Private backBr As New SolidBrush(My.Settings.gridInterfaceBackColor)
    Private backBr2 As New SolidBrush(My.Settings.selecBackColor)
    Private fnt3 As New Font(My.Settings.gridFontName, My.Settings.gridFontSize * 1.25)
    Private fmt As New StringFormat

    ''' <summary>
    ''' Uses the same row mapping as layOddsCell, reads the row's stop-loss flag, and invalidates
    ''' only when the flag changes.
    ''' </summary>
    Public Sub updateDisplay(rowIndex As Integer)
        Dim tb As betfairTabPage = DirectCast(Me.DataGridView, StandardGrid).tb
        Dim ind As Integer

        If tb.gridSortOrder.SelectedIndex = 0 Then
            ind = rowIndex
        Else
            ind = Val(tb.BetsData.DefaultView(rowIndex).Item("index").ToString)
        End If

        If Not IsNothing(tb.stopLBetsForm) Then
            ' If the form is absent or its array is shorter than the index, stopLActive keeps its
            ' previous value, so no repaint follows.
            If tb.stopLBetsForm.stopLossActive.Length - 1 >= ind Then
                stopLActive = tb.stopLBetsForm.stopLossActive(ind)
            End If
        End If
        If stopLActive <> prevStopLActive Then
            Me.DataGridView.InvalidateCell(Me)
        End If
        prevStopLActive = stopLActive
    End Sub

    ''' <summary>
    ''' Only the background brush is refreshed. backBr2 and the font keep the values from when the
    ''' cell was created.
    ''' </summary>
    Private Sub checkColors()
        If backBr.Color <> My.Settings.gridInterfaceBackColor Then
            backBr = New SolidBrush(My.Settings.gridInterfaceBackColor)
        End If
    End Sub

    Protected Overrides Sub Paint(graphics As Graphics, clipBounds As Rectangle, cellBounds As Rectangle, rowIndex As Integer, cellState As DataGridViewElementStates, value As Object, formattedValue As Object, errorText As String, cellStyle As DataGridViewCellStyle, advancedBorderStyle As DataGridViewAdvancedBorderStyle, paintParts As DataGridViewPaintParts)
        Try
            cellBounds.Height = cellBounds.Height - Me.DataGridView.RowTemplate.DividerHeight
            checkColors()
            Dim tb As betfairTabPage = DirectCast(Me.DataGridView, StandardGrid).tb
            Dim rct As Rectangle

            fmt.Alignment = StringAlignment.Center
            fmt.LineAlignment = StringAlignment.Center

            rct = New Rectangle(cellBounds.X, cellBounds.Y + 8, cellBounds.Width, cellBounds.Height - 16)
            ' The selection-colour background signals an active stop loss, and the red "C" is
            ' drawn the same way in both cases.
            If Not stopLActive Then
                graphics.FillRectangle(backBr, cellBounds)
            Else
                graphics.FillRectangle(backBr2, cellBounds)
            End If
            graphics.FillEllipse(Brushes.Red, rct)
            graphics.DrawString("C", fnt3, Brushes.White, cellBounds, fmt)
            graphics.DrawRectangle(DirectCast(Me.DataGridView, StandardGrid).gridLinePen, cellBounds)
        Catch ex As Exception
        End Try
    End Sub
End Class


''' <summary>
''' Draws a tick box that shows a green tick when the row's "Reverse Bet" field is true.
''' </summary>
Class reverseCell
    Inherits DataGridViewTextBoxCell
    Private reverse As Boolean
    Private prevReverse As Boolean
    Private backBr As New SolidBrush(My.Settings.gridInterfaceBackColor)
    Private forePen As New Pen(My.Settings.gridInterfaceForeColor)

    Private Sub checkColors()
        If backBr.Color <> My.Settings.gridInterfaceBackColor Then
            backBr = New SolidBrush(My.Settings.gridInterfaceBackColor)
        End If
        If forePen.Color <> My.Settings.gridInterfaceForeColor Then
            forePen = New Pen(My.Settings.gridInterfaceForeColor)
        End If
    End Sub

    Public Sub updateDisplay(rowIndex As Integer)
        Dim tb As betfairTabPage = DirectCast(Me.DataGridView, StandardGrid).tb
        Dim ind As Integer

        If tb.gridSortOrder.SelectedIndex = 0 Then
            ind = rowIndex
        Else
            ind = Val(tb.BetsData.DefaultView(rowIndex).Item("index").ToString)
        End If
        ' The field's text is converted to Boolean by the assignment, so "True" or "False" text
        ' sets the flag.
        reverse = tb.BetsData.Rows(ind).Item("Reverse Bet").ToString
        If reverse <> prevReverse Then
            Me.DataGridView.InvalidateCell(Me)
        End If
        prevReverse = reverse
    End Sub

    Protected Overrides Sub Paint(graphics As Graphics, clipBounds As Rectangle, cellBounds As Rectangle, rowIndex As Integer, cellState As DataGridViewElementStates, value As Object, formattedValue As Object, errorText As String, cellStyle As DataGridViewCellStyle, advancedBorderStyle As DataGridViewAdvancedBorderStyle, paintParts As DataGridViewPaintParts)
        Try
            cellBounds.Height = cellBounds.Height - Me.DataGridView.RowTemplate.DividerHeight
            checkColors()

            graphics.FillRectangle(backBr, cellBounds)
            ' The box outline is inset 10 pixels from every edge of the cell.
            graphics.DrawRectangle(forePen, cellBounds.X + 10, cellBounds.Y + 10, cellBounds.Width - 20, cellBounds.Height - 20)

            ' The tick is two 3-pixel green lines, down to a point 15 pixels in and 20 down, then
            ' up to near the top right.
            If reverse Then
                Dim revBarPen As New Pen(Color.Green)
                revBarPen.Width = 3
                graphics.DrawLine(revBarPen, cellBounds.X + 10, cellBounds.Y + 15, cellBounds.X + 15, cellBounds.Y + 20)
                graphics.DrawLine(revBarPen, cellBounds.X + 15, cellBounds.Y + 20, cellBounds.X + cellBounds.Width - 7, cellBounds.Y + 7)
                revBarPen.Dispose()
            End If

            graphics.DrawRectangle(DirectCast(Me.DataGridView, StandardGrid).gridLinePen, cellBounds)
        Catch ex As Exception
        End Try
    End Sub
End Class
