' A grid cell that shows one back price level for a selection row, with the odds in its top half
' and the money available in its bottom half. updateDisplay reads the row's data from the tab
' page's BetsData into fields, compares them with the prev* copies from the last call, and
' invalidates only this cell when something changed. Paint then draws the price state from those
' fields, so updateDisplay must run before Paint can show current data. Two timers end the
' short-lived effects, the last-traded flash and the click highlight, and both hand back to the UI
' thread through MainForm.Invoke and invalidateMe.
Imports System.Runtime.CompilerServices
Imports System.Drawing.Drawing2D
Imports System.Windows.Forms.VisualStyles
Imports System.Math
Imports Timer = System.Timers.Timer
Imports Timers = System.Timers

Class backOddsCell
    Inherits DataGridViewTextBoxCell

    ' Note: some properties are only used (and set) because reverseBet otherwise does not get set until after the rowCheck function (in updateOddsCell code) is complete.

    Public oddsCol As Byte
    ''' <summary>
    ''' Backing field for hilite; when True, Paint draws a red 2-pixel border inside the cell.
    ''' </summary>
    Private hilite_ As Boolean
    ''' <summary>
    ''' Holds the row's "virtualBet" string; it is refreshed only while cross-matching highlighting
    ''' is active, and otherwise keeps its last value.
    ''' </summary>
    Private vBetType As String
    Private prevVBetType As String
    ''' <summary>
    ''' Three two-character codes cut from vBetType, one per price column and indexed by oddsCol -
    ''' 1; for example "L1L2L1" gives "L1", "L2", "L1".
    ''' </summary>
    Private virtualBetType(2) As String
    Private cmBrush As New SolidBrush(Color.FromArgb(90, 255, 255, 0)) ' pale yellow
    Private hiliteClickBrush As New SolidBrush(Color.FromArgb(120, 255, 255, 0)) ' translucent yellow
    ''' <summary>
    ''' Per-column flags saying the user has an unmatched bet at this level; Paint shows the money
    ''' in red when the flag is set.
    ''' </summary>
    Private unmatchedAtOdds(2) As Boolean
    ''' <summary>
    ''' The prev* fields hold what the last updateDisplay call saw, so that a repaint is requested
    ''' only on a change.
    ''' </summary>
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
    ''' Measures the time since the click; hiliteClickInPlayDelay is in seconds, since both its
    ''' readers multiply it by 1000.
    ''' </summary>
    Private hiliteClickSW As New Stopwatch
    Private hiliteClickInPlayDelay As Integer
    ''' <summary>
    ''' A System.Timers.Timer raises Elapsed on a pool thread, which is why its handler marshals to
    ''' the UI thread.
    ''' </summary>
    Private WithEvents flashTimer As New Timer
    ''' <summary>
    ''' Recreated on every flashing click, with a callback every 100 ms that drives the click
    ''' animation.
    ''' </summary>
    Private WithEvents clickFlashTimer As Threading.Timer
    Private foreBr As New SolidBrush(My.Settings.gridInterfaceForeColor)

    ''' <summary>
    ''' Loads this cell's column (oddsCol) of the row into fields, starts the flash and click timers
    ''' when needed, and invalidates the cell if any shown input differs from the previous call.
    ''' </summary>
    Public Sub updateDisplay(rowIndex As Integer, Optional flashClicked As Boolean = False, Optional inPlayDelay As Integer = 0)
        Dim tb As betfairTabPage = DirectCast(DataGridView, StandardGrid).tb
        Dim sortRow As Integer
        Dim i As Byte
        Dim unmatched(2) As Boolean
        Dim altKeyDown As Boolean = ((Control.ModifierKeys And Keys.Alt) = Keys.Alt)

        ' Once set, hiliteClicked stays True until clickFlashTimerElapsed clears it through
        ' invalidateMe.
        If flashClicked Then hiliteClicked = True

        ' When the sort selection is 0, displayed rows match BetsData rows; otherwise the view
        ' row's "index" column maps back to the BetsData row, and Val turns non-numeric text into
        ' 0.
        If tb.gridSortOrder.SelectedIndex = 0 Then
            sortRow = rowIndex
        Else
            sortRow = CInt(Val(tb.BetsData.DefaultView.Item(rowIndex).Item("index").ToString))
        End If

        If My.Settings.hiliteCrossMatching And tb.isCrossMatched And My.Settings.crossMatching Then
            vBetType = tb.BetsData.Rows(sortRow).Item("virtualBet").ToString
            virtualBetType(0) = Mid(vBetType, 1, 2)
            virtualBetType(1) = Mid(vBetType, 3, 2)
            virtualBetType(2) = Mid(vBetType, 5, 2)
        End If

        ' With the setting off, unmatched stays all False, so the copy below clears any flags set
        ' earlier.
        If My.Settings.hiliteGridUnmatchedOdds Then tb.getUnmatchedAt(sortRow, "Back", unmatched)

        For i = 0 To 2
            unmatchedAtOdds(i) = unmatched(i)
        Next

        reverseBet = CBool(tb.BetsData.Rows(sortRow).Item("Reverse bet"))
        ' Holding Alt forces the reverse colouring when the gridAltReverseOdds setting allows it.
        If altKeyDown And My.Settings.gridAltReverseOdds Then reverseBet = True

        odds = tb.getOdds(tb.BetsData.Rows(sortRow).Item("Back Odds " & oddsCol.ToString).ToString)
        ' Flashes only when this level's odds equal the row's last traded price,
        ' gridLastTradedIncrease is True for the row, and flashing is enabled in settings.
        flashLastMatched = ((odds = tb.gridLastTradedPrice(sortRow)) And tb.gridLastTradedIncrease(sortRow) And My.Settings.gridFlashLastPriceMatched)

        ' Only the first price column decides hiding: a row whose best back odds exceed a non-zero
        ' hideSelecPrice is added to the grid's hiddenRows.
        If oddsCol = 1 And tb.hideSelecPrice <> 0 And odds > tb.hideSelecPrice Then
            DirectCast(Me.DataGridView, StandardGrid).hiddenRows.Add(rowIndex, rowIndex.ToString)
        End If

        moneyAvail = tb.getMoneyAvailable(tb.BetsData.Rows(sortRow).Item("Back Odds " & oddsCol.ToString).ToString)

        ' Only this column's unmatched flag is compared. While flashLastMatched or hiliteClicked
        ' is True, every call invalidates, which keeps the flash and animation repainting.
        If vBetType <> prevVBetType Or unmatchedAtOdds(oddsCol - 1) <> prevUnmatchedAtOdds(oddsCol - 1) _
            Or reverseBet <> prevReverseBet Or odds <> prevOdds _
            Or moneyAvail <> prevMoneyAvail Or flashLastMatched <> prevFlashLastMatched Or flashLastMatched _
            Or hiliteClicked <> prevHiliteClicked Or hiliteClicked Then

            If flashLastMatched Then
                ' Runs once, because the Elapsed handler disables the timer; the yellow flash
                ' therefore lasts about 100 ms after the last matching update.
                flashTimer.Interval = 100
                flashTimer.Enabled = True
            End If
            If flashClicked Then
                hiliteClickSW.Reset()
                hiliteClickSW.Start()
                hiliteClickInPlayDelay = inPlayDelay
                ' Disposing the previous timer means a second click restarts the animation instead
                ' of running two timers.
                clickFlashTimer?.Dispose()
                clickFlashTimer = New Threading.Timer(AddressOf clickFlashTimerElapsed, Nothing, 100, 100)
            End If
            DataGridView.InvalidateCell(Me) ' invalidate cell so that only this cell is repainted when required
        End If

        ' The copies are taken whether or not a repaint was requested, so the next call compares
        ' against this call.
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
            hilite = hilite_
        End Get
        Set(ByVal value As Boolean)
            If hilite_ <> value Then
                hilite_ = value
                Me.DataGridView.InvalidateCell(Me)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Rebuilds the text brush only when the colour setting has changed, which avoids allocating a
    ''' brush on every paint.
    ''' </summary>
    Private Sub checkColors()
        If foreBr.Color <> My.Settings.gridInterfaceForeColor Then
            foreBr = New SolidBrush(My.Settings.gridInterfaceForeColor)
        End If
    End Sub

    Protected Overrides Sub Paint(ByVal graphics As System.Drawing.Graphics, ByVal clipBounds As System.Drawing.Rectangle, ByVal cellBounds As System.Drawing.Rectangle,
                                  ByVal rowIndex As Integer, ByVal cellState As System.Windows.Forms.DataGridViewElementStates, ByVal value As Object,
                                  ByVal formattedValue As Object, ByVal errorText As String, ByVal cellStyle As System.Windows.Forms.DataGridViewCellStyle,
                                  ByVal advancedBorderStyle As System.Windows.Forms.DataGridViewAdvancedBorderStyle, ByVal paintParts As System.Windows.Forms.DataGridViewPaintParts)
        Try
            ' Removes the row divider from the drawing area so fills and borders stop above it.
            cellBounds.Height -= DataGridView.RowTemplate.DividerHeight

            checkColors()

            Dim TopHalf, BottomHalf, theBox As Rectangle
            Dim reverseBorderPen As Pen = Nothing
            Dim borderPen As New Pen(Color.FromArgb(102, 102, 102))
            Dim tb As betfairTabPage = DirectCast(DataGridView, StandardGrid).tb
            Dim bHiliteCrossMatching As Boolean = My.Settings.hiliteCrossMatching And tb.isCrossMatched And My.Settings.crossMatching
            Dim L1orL2 As String

            Dim backBrush As New SolidBrush(My.Settings.backOddsColor)
            Dim layBrush As New SolidBrush(My.Settings.layOddsColor)
            Dim sFont As New Font(My.Settings.gridFontName, My.Settings.gridFontSize)
            Dim headingFont As New Font(My.Settings.gridFontName, CSng(My.Settings.gridFontSize * 1.25), FontStyle.Bold)
            Dim sFormat As New StringFormat
            Dim amountsBr As Brush = Nothing
            Dim backBrushS, layBrushS, backBrushSS, layBrushSS As SolidBrush
            Dim theL2Box As Rectangle

            Rem Set cell interior
            sFormat.Alignment = StringAlignment.Center
            sFormat.LineAlignment = StringAlignment.Center

            ' With shading on, columns 2 and 3 use colours lightened once and twice from the base
            ' colour; with it off, the S and SS variables are the same objects as backBrush and
            ' layBrush.
            If My.Settings.backLayPricesShaded Then
                backBrushS = New SolidBrush(tb.lightenColor(layBrush.Color))
                layBrushS = New SolidBrush(tb.lightenColor(backBrushS.Color))
                backBrushSS = New SolidBrush(tb.lightenColor(backBrush.Color))
                layBrushSS = New SolidBrush(tb.lightenColor(backBrushSS.Color))
            Else
                backBrushS = layBrush
                layBrushS = layBrush
                backBrushSS = backBrush
                layBrushSS = backBrush
            End If

            If My.Settings.pricesGrid3DEffect Then
                theBox = New Rectangle(cellBounds.X + 1, cellBounds.Top + 1, cellBounds.Width - 2, cellBounds.Height - 2)
            Else
                theBox = New Rectangle(cellBounds.X, cellBounds.Top, cellBounds.Width, cellBounds.Height)
            End If

            ' CInt rounds half to even, so a height of 41 gives halves of 20 while 43 gives 22.
            ' BottomHalf is placed before TopHalf is moved 2 px down.
            TopHalf = New Rectangle(theBox.X, theBox.Y, theBox.Width, CInt(theBox.Height / 2))
            BottomHalf = New Rectangle(TopHalf.X, TopHalf.Y + TopHalf.Height, TopHalf.Width, TopHalf.Height)
            TopHalf = New Rectangle(TopHalf.X, TopHalf.Y + 2, TopHalf.Width, TopHalf.Height)

            ' Reverse rows fill from the lay colour chain (column 1 layBrush, column 2 once
            ' lightened, column 3 twice lightened), and normal rows use the same pattern on the
            ' back colour.
            If reverseBet Then
                Select Case oddsCol
                    Case 3
                        amountsBr = layBrushS
                    Case 2
                        amountsBr = backBrushS
                    Case 1
                        amountsBr = layBrush
                End Select
                reverseBorderPen = New Pen(Color.FromArgb(177, 78, 158)) ' purple
            Else
                Select Case oddsCol
                    Case 3
                        amountsBr = layBrushSS
                    Case 2
                        amountsBr = backBrushSS
                    Case 1
                        amountsBr = backBrush
                End Select
                reverseBorderPen = New Pen(Color.FromArgb(113, 139, 192))
            End If

            ' A flash overrides the column colour with yellow; this new brush is the only
            ' amountsBr disposed afterwards.
            If flashLastMatched Then
                amountsBr = New SolidBrush(Color.Yellow)
            End If

            graphics.FillRectangle(amountsBr, theBox)

            If My.Settings.pricesGrid3DEffect Then
                graphics.DrawRectangle(borderPen, theBox)
                graphics.DrawLine(reverseBorderPen, theBox.X + (theBox.Width - 1), theBox.Y + 1, theBox.X + (theBox.Width - 1), theBox.Y + (theBox.Height - 1)) ' RH vertical line
                graphics.DrawLine(reverseBorderPen, theBox.X + 1, theBox.Y + (theBox.Height - 1), theBox.X + (theBox.Width - 1), theBox.Y + (theBox.Height - 1)) ' bottom line
            End If

            ' Zero odds means no price at this level, so the cell is left as a plain coloured box.
            If odds <> 0 Then
                graphics.DrawString(CStr(odds), headingFont, foreBr, TopHalf, sFormat)
                ' An "L1" code shades both the odds and the money, while "L2" shades only the
                ' money.
                If bHiliteCrossMatching Then
                    L1orL2 = virtualBetType(oddsCol - 1)
                    If L1orL2 = "L1" Then
                        theL2Box = New Rectangle(TopHalf.X + 1, TopHalf.Y, TopHalf.Width - 2, TopHalf.Height - 1)
                        graphics.FillRectangle(cmBrush, theL2Box)
                    End If
                End If
                If moneyAvail <> 0 Then
                    If unmatchedAtOdds(oddsCol - 1) Then
                        graphics.DrawString(currencySymbol & CStr(moneyAvail), sFont, Brushes.Red, BottomHalf, sFormat)
                    Else
                        graphics.DrawString(currencySymbol & CStr(moneyAvail), sFont, foreBr, BottomHalf, sFormat)
                    End If
                    If bHiliteCrossMatching Then
                        L1orL2 = virtualBetType(oddsCol - 1)
                        If L1orL2 = "L1" Or L1orL2 = "L2" Then
                            theL2Box = New Rectangle(BottomHalf.X + 1, BottomHalf.Y + 1, BottomHalf.Width - 2, BottomHalf.Height - 2)
                            graphics.FillRectangle(cmBrush, theL2Box)
                        End If
                    End If
                End If
            End If

            If hilite_ Then
                theBox = New Rectangle(theBox.X + 2, theBox.Y + 2, theBox.Width - 3, theBox.Height - 3)
                Using hilitePen As New Pen(Color.Red, 2)
                    graphics.DrawRectangle(hilitePen, theBox)
                End Using
            End If
            ' The grid line is drawn on the full cell bounds after the fills so that it stays
            ' visible.
            graphics.DrawRectangle(DirectCast(Me.DataGridView, StandardGrid).gridLinePen, cellBounds)

            ' With no in-play delay, a full translucent disc is drawn. Otherwise a pie sweeps
            ' clockwise from the top in proportion to the elapsed delay, under a full disc; for
            ' example, a 5 s delay at 2500 ms gives 0.5 and a 180° sweep.
            If hiliteClicked Then
                Dim theBounds As New Rectangle(cellBounds.X + 5, cellBounds.Y + 5, cellBounds.Width - 10, cellBounds.Height - 10)

                If hiliteClickInPlayDelay = 0 Then
                    graphics.FillEllipse(hiliteClickBrush, theBounds)
                Else
                    Dim sinceClicked As Long = hiliteClickSW.ElapsedMilliseconds
                    If sinceClicked < hiliteClickInPlayDelay * 1000 Then
                        Dim pcComplete As Double = sinceClicked / (hiliteClickInPlayDelay * 1000)
                        graphics.FillPie(hiliteClickBrush, theBounds, 270, CSng(360 * pcComplete))
                    End If
                    graphics.FillEllipse(hiliteClickBrush, theBounds)
                End If
            End If

            borderPen.Dispose()
            reverseBorderPen.Dispose()
            If flashLastMatched Then amountsBr.Dispose()
            ' The shaded brushes are disposed only when shading created them, because otherwise
            ' they are backBrush and layBrush, which are disposed just below.
            If My.Settings.backLayPricesShaded Then
                backBrushS.Dispose()
                layBrushS.Dispose()
                backBrushSS.Dispose()
                layBrushSS.Dispose()
            End If
            backBrush.Dispose()
            layBrush.Dispose()
            sFont.Dispose()
            headingFont.Dispose()
            sFormat.Dispose()
        Catch ex As Exception
            logDiagnostic(Nothing, ex.ToString, Nothing)

        End Try
    End Sub

    Private Delegate Sub invalidateMeDeleg(ByVal flashLastMatched_ As Boolean, ByVal hiliteClicked_ As Boolean)

    ''' <summary>
    ''' Disables the one-shot timer, then asks the UI thread to clear flashLastMatched and repaint.
    ''' </summary>
    Private Sub flashTimer_Elapsed(sender As Object, e As Timers.ElapsedEventArgs) Handles flashTimer.Elapsed
        Try
            flashTimer.Enabled = False
            MainForm.Invoke(New invalidateMeDeleg(AddressOf invalidateMe), True, False)
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Runs on the UI thread through Invoke. DataGridView may be Nothing once the cell has left its
    ''' grid, so the call is null-conditional.
    ''' </summary>
    Private Sub invalidateMe(ByVal flashLastMatched_ As Boolean, ByVal hiliteClicked_ As Boolean)
        Try
            If flashLastMatched_ Then flashLastMatched = False
            If hiliteClicked_ Then hiliteClicked = False
            Me.DataGridView?.InvalidateCell(Me)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Each 100 ms tick repaints so the pie grows; once the delay has passed, the timer is stopped
    ''' and disposed and the highlight is cleared. With a delay of 0, the first tick already clears
    ''' it.
    ''' </summary>
    Private Sub clickFlashTimerElapsed(ByVal state As Object)
        Try
            Dim sinceClicked As Long = hiliteClickSW.ElapsedMilliseconds

            If sinceClicked >= hiliteClickInPlayDelay * 1000 Then
                hiliteClickSW.Stop()
                clickFlashTimer.Dispose()
                MainForm.Invoke(New invalidateMeDeleg(AddressOf invalidateMe), False, True)
            Else
                MainForm.Invoke(New invalidateMeDeleg(AddressOf invalidateMe), False, False)
            End If
        Catch ex As Exception
        End Try
    End Sub

End Class
