' Custom DataGridView cells that draw their own content in place of the text box cell's default
' rendering. Each Paint override trims the bounds by the row template's divider height, fills a
' background, draws text or an image, and finishes with the grid's gridLinePen outline. The three
' stake cells show a fixed stake on a solid colour and have a hilite flag that repaints only that
' cell when it changes. spCell, profitCell and levelProfitCell depend on row data: the grid calls
' updateDisplay(rowIndex) to copy values from BetsData and tb into fields, invalidating only when
' something changed, and Paint later draws from those cached fields rather than from its value
' argument. Every Paint swallows its exceptions, so a failure leaves the cell partly drawn instead
' of raising.
Option Strict On
Imports System.Drawing.Drawing2D

''' <summary>
''' Draws tb's rightArrow image stretched over the cell on the interface background colour; the
''' cell's value is never drawn.
''' </summary>
Class incLayOddsCell
    Inherits DataGridViewTextBoxCell
    ''' <summary>
    ''' One brush per cell, reused across paints; its Color is reset from settings on every Paint,
    ''' so a colour change shows on the next repaint without a new brush.
    ''' </summary>
    Dim backBr As New SolidBrush(My.Settings.gridInterfaceBackColor)

    Protected Overrides Sub Paint(ByVal graphics As System.Drawing.Graphics,
        ByVal clipBounds As System.Drawing.Rectangle, ByVal cellBounds As System.Drawing.Rectangle,
        ByVal rowIndex As Integer, ByVal cellState As System.Windows.Forms.DataGridViewElementStates,
        ByVal value As Object, ByVal formattedValue As Object, ByVal errorText As String,
        ByVal cellStyle As System.Windows.Forms.DataGridViewCellStyle,
        ByVal advancedBorderStyle As System.Windows.Forms.DataGridViewAdvancedBorderStyle,
        ByVal paintParts As System.Windows.Forms.DataGridViewPaintParts)

        Try
            ' cellBounds is passed ByVal, so trimming it only affects this paint: the fill and
            ' outline stop above the row divider instead of covering it.
            cellBounds.Height -= Me.DataGridView.RowTemplate.DividerHeight

            ' The cast requires the owning grid to be a StandardGrid; any other grid throws here
            ' and the catch leaves the cell unpainted.
            Dim tab As betfairTabPage = CType(DataGridView, StandardGrid).tb
            backBr.Color = My.Settings.gridInterfaceBackColor
            graphics.FillRectangle(backBr, cellBounds)
            ' DrawImage with a destination rectangle scales the image to the trimmed cell size, so
            ' it stretches with the column width and row height.
            graphics.DrawImage(tab.rightArrow, cellBounds)
            ' Outline is drawn after the image so the grid line stays visible on top of it.
            graphics.DrawRectangle(CType(Me.DataGridView, StandardGrid).gridLinePen, cellBounds)
        Catch ex As Exception
        End Try
    End Sub
End Class

''' <summary>
''' Shows My.Settings.altBackStake centred in white on blue, with an optional red inner frame when
''' hilite is set.
''' </summary>
Class altBackStakeCell
    Inherits DataGridViewTextBoxCell

    Private hilite_ As Boolean
    ''' <summary>
    ''' The setter repaints only when the value actually changes, so repeated calls with the same
    ''' value cost nothing; it needs the cell to be in a grid already, because DataGridView is
    ''' dereferenced.
    ''' </summary>
    Public Property hilite As Boolean
        Get
            Return hilite_
        End Get
        Set(value As Boolean)
            If hilite_ <> value Then
                hilite_ = value
                Me.DataGridView.InvalidateCell(Me)
            End If
        End Set
    End Property

    Protected Overrides Sub Paint(ByVal graphics As System.Drawing.Graphics,
        ByVal clipBounds As System.Drawing.Rectangle, ByVal cellBounds As System.Drawing.Rectangle,
        ByVal rowIndex As Integer, ByVal cellState As System.Windows.Forms.DataGridViewElementStates,
        ByVal value As Object, ByVal formattedValue As Object, ByVal errorText As String,
        ByVal cellStyle As System.Windows.Forms.DataGridViewCellStyle,
        ByVal advancedBorderStyle As System.Windows.Forms.DataGridViewAdvancedBorderStyle,
        ByVal paintParts As System.Windows.Forms.DataGridViewPaintParts)

        Try
            cellBounds.Height -= Me.DataGridView.RowTemplate.DividerHeight
            ' A new font is built on every paint at 1.25 times the configured size, e.g. size 8
            ' gives 10 points, and is disposed after drawing.
            Dim fnt As New Font(My.Settings.gridFontName, CSng(My.Settings.gridFontSize * 1.25))
            Dim fmt As New StringFormat
            fmt.Alignment = StringAlignment.Center
            fmt.LineAlignment = StringAlignment.Center

            graphics.FillRectangle(Brushes.Blue, cellBounds)
            ' Draws the setting rather than the cell value, so a changed stake appears only after
            ' something repaints this cell; the RectangleF conversion centres the text in the
            ' whole trimmed cell.
            graphics.DrawString(My.Settings.altBackStake.ToString, fnt, Brushes.White, CType(cellBounds, RectangleF), fmt)
            If hilite_ Then
                ' Inset frame: for a cell at (0,0) sized 60x20 the rectangle is (2,2) 57x17, and
                ' the 2-pixel red pen draws it just inside the grid outline.
                Dim highlightingCell As Rectangle = New Rectangle(cellBounds.X + 2, cellBounds.Y + 2, cellBounds.Width - 3, cellBounds.Height - 3)
                Using hlPen As New Pen(Color.Red, 2)
                    graphics.DrawRectangle(hlPen, highlightingCell)
                End Using
            End If
            ' Outline is drawn last so the grid line sits over the fill and the highlight.
            graphics.DrawRectangle(CType(Me.DataGridView, StandardGrid).gridLinePen, cellBounds)
            fnt.Dispose()
            fmt.Dispose()
        Catch ex As Exception
        End Try
    End Sub
End Class

''' <summary>
''' Same layout and highlight behaviour as altBackStakeCell, but on magenta showing
''' My.Settings.altLayStake.
''' </summary>
Class altLayStakeCell
    Inherits DataGridViewTextBoxCell

    Private hilite_ As Boolean
    Public Property hilite As Boolean
        Get
            Return hilite_
        End Get
        Set(value As Boolean)
            If hilite_ <> value Then
                hilite_ = value
                Me.DataGridView.InvalidateCell(Me)
            End If
        End Set
    End Property

    Protected Overrides Sub Paint(ByVal graphics As System.Drawing.Graphics,
        ByVal clipBounds As System.Drawing.Rectangle, ByVal cellBounds As System.Drawing.Rectangle,
        ByVal rowIndex As Integer, ByVal cellState As System.Windows.Forms.DataGridViewElementStates,
        ByVal value As Object, ByVal formattedValue As Object, ByVal errorText As String,
        ByVal cellStyle As System.Windows.Forms.DataGridViewCellStyle,
        ByVal advancedBorderStyle As System.Windows.Forms.DataGridViewAdvancedBorderStyle,
        ByVal paintParts As System.Windows.Forms.DataGridViewPaintParts)

        Try
            cellBounds.Height -= Me.DataGridView.RowTemplate.DividerHeight
            Dim fnt As New Font(My.Settings.gridFontName, CSng(My.Settings.gridFontSize * 1.25))
            Dim fmt As New StringFormat
            fmt.Alignment = StringAlignment.Center
            fmt.LineAlignment = StringAlignment.Center

            graphics.FillRectangle(Brushes.Magenta, cellBounds)
            graphics.DrawString(My.Settings.altLayStake.ToString, fnt, Brushes.White, CType(cellBounds, RectangleF), fmt)
            If hilite_ Then
                Dim highlightingCell As Rectangle = New Rectangle(cellBounds.X + 2, cellBounds.Y + 2, cellBounds.Width - 3, cellBounds.Height - 3)
                Using hlPen As New Pen(Color.Red, 2)
                    graphics.DrawRectangle(hlPen, highlightingCell)
                End Using
            End If
            graphics.DrawRectangle(CType(Me.DataGridView, StandardGrid).gridLinePen, cellBounds)
            fnt.Dispose()
            fmt.Dispose()
        Catch ex As Exception
        End Try
    End Sub
End Class

''' <summary>
''' Same magenta layout as altLayStakeCell, but its text is layAt1000Stake instead of a settings
''' value.
''' </summary>
Class lay1000Cell
    Inherits DataGridViewTextBoxCell

    Private hilite_ As Boolean
    Public Property hilite As Boolean
        Get
            Return hilite_
        End Get
        Set(value As Boolean)
            If hilite_ <> value Then
                hilite_ = value
                Me.DataGridView.InvalidateCell(Me)
            End If
        End Set
    End Property

    Protected Overrides Sub Paint(ByVal graphics As System.Drawing.Graphics,
        ByVal clipBounds As System.Drawing.Rectangle, ByVal cellBounds As System.Drawing.Rectangle,
        ByVal rowIndex As Integer, ByVal cellState As System.Windows.Forms.DataGridViewElementStates,
        ByVal value As Object, ByVal formattedValue As Object, ByVal errorText As String,
        ByVal cellStyle As System.Windows.Forms.DataGridViewCellStyle,
        ByVal advancedBorderStyle As System.Windows.Forms.DataGridViewAdvancedBorderStyle,
        ByVal paintParts As System.Windows.Forms.DataGridViewPaintParts)

        Try
            cellBounds.Height -= Me.DataGridView.RowTemplate.DividerHeight
            Dim fnt As New Font(My.Settings.gridFontName, CSng(My.Settings.gridFontSize * 1.25))
            Dim fmt As New StringFormat
            fmt.Alignment = StringAlignment.Center
            fmt.LineAlignment = StringAlignment.Center

            graphics.FillRectangle(Brushes.Magenta, cellBounds)
            graphics.DrawString(layAt1000Stake.ToString, fnt, Brushes.White, CType(cellBounds, RectangleF), fmt)
            If hilite_ Then
                Dim highlightingCell As Rectangle = New Rectangle(cellBounds.X + 2, cellBounds.Y + 2, cellBounds.Width - 3, cellBounds.Height - 3)
                Using hlPen As New Pen(Color.Red, 2)
                    graphics.DrawRectangle(hlPen, highlightingCell)
                End Using
            End If
            graphics.DrawRectangle(CType(Me.DataGridView, StandardGrid).gridLinePen, cellBounds)
            fnt.Dispose()
            fmt.Dispose()
        Catch ex As Exception
        End Try
    End Sub
End Class

''' <summary>
''' Shows the projectedSP text cached by updateDisplay, with a background that marks a back or lay
''' highlight.
''' </summary>
Class spCell
    Inherits DataGridViewTextBoxCell

    ''' <summary>
    ''' Only one of hiliteBack_ and hiliteLay_ is true after the hiliteBack or hiliteLay setters
    ''' run, but hilite sets both to the same value, so both can be true.
    ''' </summary>
    Private hiliteBack_ As Boolean
    Private hiliteLay_ As Boolean
    Private projectedSP As String
    Dim backBr As New SolidBrush(My.Settings.gridInterfaceBackColor)
    Dim foreBr As New SolidBrush(My.Settings.gridInterfaceForeColor)
    Dim backColorBrush As New SolidBrush(My.Settings.backOddsColor)
    Dim layColorBrush As New SolidBrush(My.Settings.layOddsColor)
    ''' <summary>
    ''' Font and format are created once per cell; the font is not rebuilt when grid font settings
    ''' change, unlike the brushes in checkColors.
    ''' </summary>
    Dim fnt As New Font(My.Settings.gridFontName, CSng(My.Settings.gridFontSize))
    Dim fmt As New StringFormat()

    ''' <summary>
    ''' Called at the start of each Paint so a changed colour setting replaces the matching brush
    ''' before anything is drawn.
    ''' </summary>
    Private Sub checkColors()
        If backBr.Color <> My.Settings.gridInterfaceBackColor Then backBr = New SolidBrush(My.Settings.gridInterfaceBackColor)
        If foreBr.Color <> My.Settings.gridInterfaceForeColor Then foreBr = New SolidBrush(My.Settings.gridInterfaceForeColor)
        If backColorBrush.Color <> My.Settings.backOddsColor Then backColorBrush = New SolidBrush(My.Settings.backOddsColor)
        If layColorBrush.Color <> My.Settings.layOddsColor Then layColorBrush = New SolidBrush(My.Settings.layOddsColor)
    End Sub
    ''' <summary>
    ''' Sets both flags together; the getter reports only the back flag, and a repaint follows if
    ''' either flag differed from the new value.
    ''' </summary>
    Public Property hilite As Boolean
        Get
            Return hiliteBack_
        End Get
        Set(value As Boolean)
            If hiliteBack_ <> value Or hiliteLay_ <> value Then
                hiliteBack_ = value
                hiliteLay_ = value
                Me.DataGridView.InvalidateCell(Me)
            End If
        End Set
    End Property
    ''' <summary>
    ''' Forces the lay flag to the opposite value: from back-highlighted, setting False switches to
    ''' a lay highlight rather than clearing it, while from both False, setting False changes
    ''' nothing.
    ''' </summary>
    Public Property hiliteBack As Boolean
        Get
            Return hiliteBack_
        End Get
        Set(value As Boolean)
            If hiliteBack_ <> value Then
                hiliteBack_ = value
                hiliteLay_ = Not value
                Me.DataGridView.InvalidateCell(Me)
            End If
        End Set
    End Property
    ''' <summary>
    ''' Mirror of hiliteBack: a change here puts the back flag to the opposite value, so clearing
    ''' the lay highlight turns the back highlight on.
    ''' </summary>
    Public Property hiliteLay As Boolean
        Get
            Return hiliteLay_
        End Get
        Set(value As Boolean)
            If hiliteLay_ <> value Then
                hiliteLay_ = value
                hiliteBack_ = Not value
                Me.DataGridView.InvalidateCell(Me)
            End If
        End Set
    End Property
    ''' <summary>
    ''' With sort index 0 the grid row is read directly from BetsData.Rows; otherwise it is read
    ''' through DefaultView, so the sorted view's order maps the displayed row to its data. The cell
    ''' is invalidated only when the text differs from the cached value.
    ''' </summary>
    Public Sub updateDisplay(rowIndex As Integer)
        Dim tb As betfairTabPage = CType(DataGridView, StandardGrid).tb
        Dim newSP As String

        If tb.gridSortOrder.SelectedIndex = 0 Then
            newSP = tb.BetsData.Rows(rowIndex)("projectedSP").ToString
        Else
            newSP = tb.BetsData.DefaultView.Item(rowIndex)("projectedSP").ToString
        End If

        ' VB string comparison treats Nothing and "" as equal, so an empty first value does not
        ' cause a repaint.
        If projectedSP <> newSP Then
            projectedSP = newSP
            DataGridView.InvalidateCell(Me)
        End If
    End Sub

    Protected Overrides Sub Paint(ByVal graphics As System.Drawing.Graphics,
        ByVal clipBounds As System.Drawing.Rectangle, ByVal cellBounds As System.Drawing.Rectangle,
        ByVal rowIndex As Integer, ByVal cellState As System.Windows.Forms.DataGridViewElementStates,
        ByVal value As Object, ByVal formattedValue As Object, ByVal errorText As String,
        ByVal cellStyle As System.Windows.Forms.DataGridViewCellStyle,
        ByVal advancedBorderStyle As System.Windows.Forms.DataGridViewAdvancedBorderStyle,
        ByVal paintParts As System.Windows.Forms.DataGridViewPaintParts)

        Try
            cellBounds.Height -= Me.DataGridView.RowTemplate.DividerHeight
            checkColors()
            Dim halfWidth As Integer = CInt(cellBounds.Width / 2)
            fmt.Alignment = StringAlignment.Center
            fmt.LineAlignment = StringAlignment.Center

            ' When both flags are true, as after hilite = True, the back colour wins.
            If hiliteBack_ Or hiliteLay_ Then
                If hiliteBack_ Then
                    graphics.FillRectangle(backColorBrush, cellBounds)
                Else
                    graphics.FillRectangle(layColorBrush, cellBounds)
                End If
            Else
                graphics.FillRectangle(backBr, cellBounds)
            End If

            ' Draws the cached projectedSP, not the value argument, so the text is whatever the
            ' last updateDisplay stored.
            graphics.DrawString(projectedSP, fnt, foreBr, CType(cellBounds, RectangleF), fmt)
            graphics.DrawRectangle(CType(Me.DataGridView, StandardGrid).gridLinePen, cellBounds)

        Catch ex As Exception
        End Try
    End Sub
End Class


''' <summary>
''' Shows one liability figure for win rows, or a profit over liability pair for other rows, on a
''' yellow background when the row is unmatched.
''' </summary>
Class profitCell
    Inherits DataGridViewTextBoxCell

    Private unmatched As Boolean
    Private showPlaceMarketSelected As Boolean
    Private numberOfWinners As Integer = 1
    Private liab As Decimal
    Private gridProfit As Decimal
    Private gridLiability As Decimal
    ''' <summary>
    ''' Snapshot of the last updateDisplay, used only to decide whether to invalidate.
    ''' </summary>
    Private prevUnmatched As Boolean
    Private prevShowPlaceMarketSelected As Boolean
    Private prevLiab As Decimal
    Private prevGridProfit As Decimal
    Private prevGridLiability As Decimal
    ''' <summary>
    ''' Starting at -1 makes the first updateDisplay invalidate unless the winner count it reads is
    ''' also -1.
    ''' </summary>
    Private prevNumberOfWinners As Integer = -1
    Private lineMarket As Boolean

    Dim backBr As New SolidBrush(My.Settings.gridInterfaceBackColor)
    Dim fnt As New Font(My.Settings.gridFontName, CSng(My.Settings.gridFontSize))
    Dim fnt4 As New Font(My.Settings.gridFontName, CSng(My.Settings.gridFontSize * 0.875))
    Dim fmt As New StringFormat()
    ''' <summary>
    ''' Sorted grids look up the "index" column of the DefaultView row and use it for BetsData.Rows
    ''' and tb's per-row values, so that column must hold the underlying row position: a displayed
    ''' row whose index is "3" reads row 3, and an empty index gives Val 0, row 0.
    ''' </summary>
    Public Sub updateDisplay(rowIndex As Integer)
        Dim tb As betfairTabPage = CType(DataGridView, StandardGrid).tb
        Dim dvRowIndex As Integer
        If tb.gridSortOrder.SelectedIndex = 0 Then
            dvRowIndex = rowIndex
        Else
            dvRowIndex = CInt(Val(tb.BetsData.DefaultView.Item(rowIndex)("index").ToString))
        End If
        unmatched = tb.gridUnmatched(dvRowIndex)
        showPlaceMarketSelected = tb.showPlaceMarketSelected
        numberOfWinners = tb.numberOfWinners
        lineMarket = tb.lineMarket
        liab = getVal(tb.BetsData.Rows(dvRowIndex)("Liability").ToString)
        gridProfit = tb.gridProfit(dvRowIndex)
        gridLiability = tb.gridLiability(dvRowIndex)

        ' Any one of the six compared values changing repaints the cell; lineMarket is stored but
        ' not part of this check.
        If unmatched <> prevUnmatched Or showPlaceMarketSelected <> prevShowPlaceMarketSelected _
            Or liab <> prevLiab Or gridProfit <> prevGridProfit Or gridLiability <> prevGridLiability Or numberOfWinners <> prevNumberOfWinners Then
            DataGridView.InvalidateCell(Me)
        End If
        ' The snapshot is updated every call, whether or not a repaint was requested.
        prevUnmatched = unmatched
        prevShowPlaceMarketSelected = showPlaceMarketSelected
        prevLiab = liab
        prevGridProfit = gridProfit
        prevGridLiability = gridLiability
        prevNumberOfWinners = numberOfWinners
    End Sub
    Private Sub checkColors()
        If backBr.Color <> My.Settings.gridInterfaceBackColor Then backBr = New SolidBrush(My.Settings.gridInterfaceBackColor)
    End Sub
    Protected Overrides Sub Paint(ByVal graphics As System.Drawing.Graphics,
        ByVal clipBounds As System.Drawing.Rectangle, ByVal cellBounds As System.Drawing.Rectangle,
        ByVal rowIndex As Integer, ByVal cellState As System.Windows.Forms.DataGridViewElementStates,
        ByVal value As Object, ByVal formattedValue As Object, ByVal errorText As String,
        ByVal cellStyle As System.Windows.Forms.DataGridViewCellStyle,
        ByVal advancedBorderStyle As System.Windows.Forms.DataGridViewAdvancedBorderStyle,
        ByVal paintParts As System.Windows.Forms.DataGridViewPaintParts)

        Try
            cellBounds.Height -= Me.DataGridView.RowTemplate.DividerHeight
            checkColors()

            Dim backOddsColor As SolidBrush
            ' Dark backgrounds, with every RGB channel at 50 or below such as (30,30,30), get
            ' LimeGreen for non-negative figures; lighter backgrounds get Green.
            If (My.Settings.gridInterfaceBackColor.R <= 50 And My.Settings.gridInterfaceBackColor.G <= 50 And My.Settings.gridInterfaceBackColor.B <= 50) Then
                backOddsColor = CType(Brushes.LimeGreen, SolidBrush)
            Else
                backOddsColor = CType(Brushes.Green, SolidBrush)
            End If
            fmt.Alignment = StringAlignment.Center
            fmt.LineAlignment = StringAlignment.Center

            If Not unmatched Then
                graphics.FillRectangle(backBr, cellBounds)
            Else
                graphics.FillRectangle(Brushes.Yellow, cellBounds)
            End If

            Dim selectionIsPlaceRunner As Boolean
            ' Uses the paint row index, so with the place market shown odd rows (1, 3, 5...) take
            ' the split layout and even rows the single figure.
            If showPlaceMarketSelected And rowIndex Mod 2 <> 0 Then
                selectionIsPlaceRunner = True
            Else
                selectionIsPlaceRunner = False
            End If
            ' The single liability figure is used only for one winner on a non-place row; zero and
            ' above use the green brush, negatives red.
            If numberOfWinners = 1 And Not selectionIsPlaceRunner Then
                If liab >= 0 Then
                    graphics.DrawString(FormatNumber(liab), fnt, backOddsColor, CType(cellBounds, RectangleF), fmt)
                Else
                    graphics.DrawString(FormatNumber(liab), fnt, Brushes.Red, CType(cellBounds, RectangleF), fmt)
                End If
            Else
                ' CInt rounds half to even: height 25 gives 12.5, rounded to 12, leaving the last
                ' pixel row unused, while 27 gives 13.5, rounded to 14, so botRect runs one pixel
                ' below the cell.
                Dim topRect As Rectangle = New Rectangle(cellBounds.X, cellBounds.Y, cellBounds.Width, CInt(cellBounds.Height / 2))
                Dim botRect As Rectangle = New Rectangle(topRect.X, topRect.Y + topRect.Height, topRect.Width, topRect.Height)
                ' For line markets the split branch draws no figures, leaving only the background
                ' and outline.
                If Not lineMarket Then
                    If gridProfit >= 0 Then
                        graphics.DrawString(FormatNumber(gridProfit), fnt4, backOddsColor, CType(topRect, RectangleF), fmt)
                    Else
                        graphics.DrawString(FormatNumber(gridProfit), fnt4, Brushes.Red, CType(topRect, RectangleF), fmt)
                    End If
                    If gridLiability >= 0 Then
                        graphics.DrawString(FormatNumber(gridLiability), fnt4, backOddsColor, CType(botRect, RectangleF), fmt)
                    Else
                        graphics.DrawString(FormatNumber(gridLiability), fnt4, Brushes.Red, CType(botRect, RectangleF), fmt)
                    End If

                End If
            End If

            graphics.DrawRectangle(CType(Me.DataGridView, StandardGrid).gridLinePen, cellBounds)
        Catch ex As Exception
        End Try
    End Sub
End Class

''' <summary>
''' Shows FutureLevelProfit on pale green, with LevelProfitClosed in small type at the bottom right
''' when individual profit is shown.
''' </summary>
Class levelProfitCell
    Inherits DataGridViewTextBoxCell

    Private showIndividualProfit As Boolean
    Private profit1 As String
    Private profit As Decimal
    Private profit2 As String

    ''' <summary>
    ''' Only the displayed strings are compared for change; profit is derived from profit1 and needs
    ''' no separate check.
    ''' </summary>
    Private lastProfit1 As String
    Private lastProfit2 As String

    Private hilite_ As Boolean
    Public Property hilite As Boolean
        Get
            Return hilite_
        End Get
        Set(value As Boolean)
            If hilite_ <> value Then
                hilite_ = value
                Me.DataGridView.InvalidateCell(Me)
            End If
        End Set
    End Property
    Public Sub updateDisplay(rowIndex As Integer)
        Dim tb As betfairTabPage = CType(DataGridView, StandardGrid).tb
        Dim dvRowIndex As Integer
        If tb.gridSortOrder.SelectedIndex = 0 Then
            dvRowIndex = rowIndex
        Else
            dvRowIndex = CInt(Val(tb.BetsData.DefaultView.Item(rowIndex)("index").ToString))
        End If
        ' Needs one winner and a non-Asian market, plus either prevRow = -1 or the
        ' individual-profit setting; e.g. two winners hide the second figure whatever the setting.
        showIndividualProfit = (tb.prevRow = -1 Or My.Settings.gridIndividualLevelProfit) And tb.numberOfWinners = 1 And Not tb.asianMarket
        ' Reset each call so hiding the second figure changes profit2 to "" and triggers the
        ' repaint that removes it.
        profit2 = ""
        profit1 = tb.BetsData.Rows(dvRowIndex)("FutureLevelProfit").ToString
        profit = getVal(profit1)
        If showIndividualProfit Then
            profit2 = tb.BetsData.Rows(dvRowIndex)("LevelProfitClosed").ToString
        End If

        ' The highlight is not part of this check; the hilite setter repaints on its own.
        If profit1 <> lastProfit1 Or profit2 <> lastProfit2 Then
            DataGridView.InvalidateCell(Me)
        End If
        lastProfit1 = profit1
        lastProfit2 = profit2
    End Sub

    Protected Overrides Sub Paint(ByVal graphics As System.Drawing.Graphics,
        ByVal clipBounds As System.Drawing.Rectangle, ByVal cellBounds As System.Drawing.Rectangle,
        ByVal rowIndex As Integer, ByVal cellState As System.Windows.Forms.DataGridViewElementStates,
        ByVal value As Object, ByVal formattedValue As Object, ByVal errorText As String,
        ByVal cellStyle As System.Windows.Forms.DataGridViewCellStyle,
        ByVal advancedBorderStyle As System.Windows.Forms.DataGridViewAdvancedBorderStyle,
        ByVal paintParts As System.Windows.Forms.DataGridViewPaintParts)

        Try
            cellBounds.Height -= Me.DataGridView.RowTemplate.DividerHeight
            Dim rectTop As Rectangle
            Dim fmtRight As New StringFormat
            Dim fnt As New Font(My.Settings.gridFontName, CSng(My.Settings.gridFontSize))
            ' The small font is a fixed 7-point Courier, independent of the grid font settings.
            Dim smallFnt As New Font("Courier", 7)
            Dim fmt As New StringFormat()

            fmt.Alignment = StringAlignment.Center
            fmt.LineAlignment = StringAlignment.Center
            ' Right-aligned with the default top line alignment, so the small figure sits at the
            ' top right of its strip.
            fmtRight.Alignment = StringAlignment.Far

            graphics.FillRectangle(Brushes.PaleGreen, cellBounds)

            ' An empty FutureLevelProfit, or Nothing before the first updateDisplay, leaves only
            ' the fill, highlight and outline.
            If profit1 <> "" Then

                If profit >= 0 Then
                    If Not showIndividualProfit Then
                        graphics.DrawString(FormatNumber(profit), fnt, Brushes.Black, CType(cellBounds, RectangleF), fmt)
                    Else
                        graphics.DrawString(FormatNumber(profit), fnt, Brushes.Black, CType(cellBounds, RectangleF), fmt)
                    End If
                Else
                    If Not showIndividualProfit Then
                        graphics.DrawString(FormatNumber(profit), fnt, Brushes.Red, CType(cellBounds, RectangleF), fmt)
                    Else
                        graphics.DrawString(FormatNumber(profit), fnt, Brushes.Red, CType(cellBounds, RectangleF), fmt)
                    End If
                End If
                If showIndividualProfit Then
                    ' The 13-pixel strip starts 12 pixels above the bottom: for Y=100 and height
                    ' 24, Bottom is 124 and the strip covers 112 to 125.
                    rectTop = New Rectangle(cellBounds.X, cellBounds.Bottom - 12, cellBounds.Width, 13)
                    ' The sign of the closed figure picks black or red, the same rule as the main
                    ' figure.
                    If getVal(profit2) >= 0 Then
                        graphics.DrawString(FormatNumber(getVal(profit2)), smallFnt, Brushes.Black, CType(rectTop, RectangleF), fmtRight)
                    Else
                        graphics.DrawString(FormatNumber(getVal(profit2)), smallFnt, Brushes.Red, CType(rectTop, RectangleF), fmtRight)
                    End If
                End If
            End If
            If hilite_ Then
                Dim highlightingCell As Rectangle = New Rectangle(cellBounds.X + 2, cellBounds.Y + 2, cellBounds.Width - 3, cellBounds.Height - 3)
                Using hlPen As New Pen(Color.Red, 2)
                    graphics.DrawRectangle(hlPen, highlightingCell)
                End Using
            End If

            graphics.DrawRectangle(CType(Me.DataGridView, StandardGrid).gridLinePen, cellBounds)
            smallFnt.Dispose()
            fnt.Dispose()
            fmt.Dispose()
            fmtRight.Dispose()
        Catch ex As Exception
        End Try
    End Sub
End Class
