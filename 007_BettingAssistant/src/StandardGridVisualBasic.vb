' Custom DataGridView text-box cells for the StandardGrid, each painting its own content from the
' grid's tb object and My.Settings instead of from the cell value. Cells with an updateDisplay
' method read the current data row from tb.BetsData, mapping the display row to the underlying row
' when the grid is sorted. They compare the result with what they last showed and invalidate
' themselves only when something changed. Paint then draws from those cached fields, so
' updateDisplay must run before a cell shows real data; until then it paints defaults. Every Paint
' shrinks the bounds by the row divider height, fills a background and outlines the cell with the
' grid's gridLinePen.
Option Strict Off
Option Explicit On
Imports System.Drawing.Drawing2D
Imports System.Math
Imports Microsoft.VisualBasic.FileIO.FileSystem
Imports Microsoft.VisualBasic.Devices
Imports Microsoft.VisualBasic.FileIO

''' <summary>
''' Checkbox cell for the Dutch column: draws a box with a green tick when the row's Dutch flag is
''' set and, while dutching is ticked, highlights hedge rows and shows the row's profit or loss in a
''' strip on the right.
''' </summary>
Friend Class dutchCell
    Inherits DataGridViewTextBoxCell

    ''' <summary>
    ''' Values read by the latest updateDisplay and drawn by Paint; dutchOK and dutchTicked come
    ''' from grid-wide tb members, while dutch, dutchHedge and dutchPL are per row.
    ''' </summary>
    Private dutch, dutchHedge, dutchOK, dutchTicked As Boolean

    Private dutchPL As Decimal

    ''' <summary>
    ''' Snapshot from the previous updateDisplay, compared field by field to decide whether the cell
    ''' needs repainting.
    ''' </summary>
    Private prevDutch, prevDutchHedge, prevDutchOK, prevDutchTicked As Boolean

    Private prevDutchPL As Decimal

    ''' <summary>
    ''' The brush and pen are cached and rebuilt by checkColors when the interface colors in
    ''' settings change; the P/L font is seven eighths of the grid font size.
    ''' </summary>
    Private backBr As SolidBrush = New SolidBrush(My.Settings.gridInterfaceBackColor)
    Private forePen As Pen = New Pen(My.Settings.gridInterfaceForeColor)
    Private fnt4 As Font = New Font(My.Settings.gridFontName, My.Settings.gridFontSize * 0.875)

    ''' <summary>
    ''' Compares against the current settings on each paint, so a color change takes effect at the
    ''' next repaint without allocating new objects every time.
    ''' </summary>
    Private Sub checkColors()

        If backBr.Color <> My.Settings.gridInterfaceBackColor Then backBr = New SolidBrush(My.Settings.gridInterfaceBackColor)
        If forePen.Color <> My.Settings.gridInterfaceForeColor Then forePen = New Pen(My.Settings.gridInterfaceForeColor)

    End Sub

    ''' <summary>
    ''' Reads the display row's state and invalidates the cell only when something differs from the
    ''' last call, so a periodic refresh does not repaint unchanged cells.
    ''' </summary>
    Public Sub updateDisplay(ByVal rowIndex As Integer)

        Dim tb = CType(DataGridView, StandardGrid).tb
        Dim r As Integer

        ' With sort order 0 the display row is the data row; otherwise the sorted DefaultView row
        ' carries the underlying row number in its "index" column, e.g. display row 0 holding
        ' index 4 reads BetsData.Rows(4).
        If tb.gridSortOrder.SelectedIndex = 0 Then
            r = rowIndex
        Else
            r = Val(tb.BetsData.DefaultView(rowIndex)("index").ToString)
        End If

        dutch = CBool(tb.BetsData.Rows(r)("Dutch"))
        ' dutchHedge and dutchPL are indexed by the underlying row r, not by the display row.
        dutchHedge = tb.dutchHedge(r)
        dutchOK = tb.dutchOK
        dutchTicked = tb.dutchTicked
        dutchPL = tb.dutchPL(r)

        If dutch <> prevDutch _
            Or dutchHedge <> prevDutchHedge _
            Or dutchOK <> prevDutchOK _
            Or dutchTicked <> prevDutchTicked _
            Or dutchPL <> prevDutchPL Then

            DataGridView.InvalidateCell(Me)

        End If

        ' Stored after the comparison so the next call compares against what this call just
        ' showed.
        prevDutch = dutch
        prevDutchHedge = dutchHedge
        prevDutchOK = dutchOK
        prevDutchTicked = dutchTicked
        prevDutchPL = dutchPL

    End Sub

    Protected Overrides Sub Paint(ByVal graphics As Graphics, ByVal clipBounds As System.Drawing.Rectangle, ByVal cellBounds As Rectangle, ByVal rowIndex As Integer, ByVal cellState As DataGridViewElementStates, ByVal value As Object, ByVal formattedValue As Object, ByVal errorText As String, ByVal cellStyle As DataGridViewCellStyle, ByVal advancedBorderStyle As DataGridViewAdvancedBorderStyle, ByVal paintParts As DataGridViewPaintParts)

        Try

            ' Excludes the row divider so the fill and border stay above it.
            cellBounds.Height -= DataGridView.RowTemplate.DividerHeight

            checkColors()

            Dim checkBox, pLBox As Rectangle

            graphics.FillRectangle(backBr, cellBounds)

            ' Unticked: the checkbox takes the whole cell and no P/L strip is reserved.
            If Not dutchTicked Then

                checkBox = cellBounds

            Else

                ' Ticked and wider than 70 pixels: the left part holds the checkbox and a 70 by 15
                ' strip at the bottom right holds the P/L, e.g. a 150 by 40 cell gives an 80-wide
                ' checkbox area and a strip at x+80, top+25.
                If cellBounds.Width - 70 > 0 Then

                    checkBox = New Rectangle(cellBounds.X, cellBounds.Top, cellBounds.Width - 70, cellBounds.Height)
                    pLBox = New Rectangle(checkBox.Right, checkBox.Bottom - 15, 70, 15)

                Else

                    ' Too narrow for the strip: pLBox stays an empty Rectangle with X 0, which is
                    ' what suppresses the P/L text below.
                    checkBox = New Rectangle(cellBounds.X, cellBounds.Top, cellBounds.Width, cellBounds.Height)

                End If

                ' Hedge rows get a pale green fill over the whole cell, painted before the box so
                ' the outline and tick stay visible.
                If dutchHedge Then graphics.FillRectangle(Brushes.PaleGreen, cellBounds)

            End If

            'display the checkbox https://www.codeproject.com/Questions/924720/How-to-Draw-Checkbox-Checked-or-Unchecked-Inside

            graphics.DrawRectangle(forePen, checkBox.X + 10, checkBox.Y + 10, checkBox.Width - 20, checkBox.Height - 20)

            ' The tick runs from the box's left edge down to (15, 20) and up to 7 pixels inside
            ' the top right corner, all relative to checkBox; the pen is created on each paint and
            ' disposed here.
            If dutch Then

                Dim gPen As New Pen(Color.Green)
                gPen.Width = 3

                graphics.DrawLine(gPen, checkBox.X + 10, checkBox.Y + 15, checkBox.X + 15, checkBox.Y + 20)
                graphics.DrawLine(gPen, checkBox.X + 15, checkBox.Y + 20, checkBox.X + checkBox.Width - 7, checkBox.Y + 7)
                gPen.Dispose()

            End If

            ' The P/L is drawn only when dutching is ticked and OK and a strip was laid out; zero
            ' and positive values are green, negative red, formatted to two decimals.
            If dutchTicked And dutchOK And pLBox.X <> 0 Then

                If dutchPL >= 0 Then

                    graphics.DrawString(FormatNumber(dutchPL, 2), fnt4, Brushes.Green, pLBox)

                Else

                    graphics.DrawString(FormatNumber(dutchPL, 2), fnt4, Brushes.Red, pLBox)

                End If

            End If

            ' Outline drawn last so it sits on top of the fills.
            graphics.DrawRectangle(CType(DataGridView, StandardGrid).gridLinePen, cellBounds)

        Catch ex As Exception

        End Try

    End Sub

End Class

''' <summary>
''' Editable cell showing the row's "Back Stake" text centred in blue, raising stakeChanged when the
''' stake changes after it was first filled.
''' </summary>
Friend Class backStakeCell
    Inherits DataGridViewTextBoxCell

    ''' <summary>
    ''' Text last read from the data row, and the text read before it.
    ''' </summary>
    Private stake, prevStake As String

    Private backBr As SolidBrush = New SolidBrush(My.Settings.gridInterfaceBackColor)

    Private fnt As Font = New Font(My.Settings.gridFontName, My.Settings.gridFontSize)

    Private fmt As StringFormat = New StringFormat

    ''' <summary>
    ''' Raised by updateDisplay, not by user editing in this class.
    ''' </summary>
    Event stakeChanged()

    ''' <summary>
    ''' Same row mapping as dutchCell.updateDisplay, reading the "Back Stake" column.
    ''' </summary>
    Public Sub updateDisplay(ByVal rowIndex As Integer)

        Dim tb = CType(DataGridView, StandardGrid).tb
        Dim r As Integer

        If tb.gridSortOrder.SelectedIndex = 0 Then
            r = rowIndex
        Else
            r = Val(tb.BetsData.DefaultView(rowIndex)("index").ToString)
        End If

        stake = tb.BetsData.Rows(r)("Back Stake")

        If stake <> prevStake Then

            DataGridView.InvalidateCell(Me)

            ' String fields start as Nothing, which VB compares equal to "", so the first fill of
            ' a cell invalidates it without raising stakeChanged; a change from an empty stake
            ' also raises nothing.
            If prevStake <> "" Then RaiseEvent stakeChanged()

        End If

        ' Updated on every call, whether or not the stake changed.
        prevStake = stake

    End Sub

    Private Sub checkColors()

        If backBr.Color <> My.Settings.gridInterfaceBackColor Then backBr = New SolidBrush(My.Settings.gridInterfaceBackColor)

    End Sub

    Protected Overrides Sub Paint(ByVal graphics As Graphics, ByVal clipBounds As Rectangle, ByVal cellBounds As Rectangle, ByVal rowIndex As Integer, ByVal cellState As DataGridViewElementStates, ByVal value As Object, ByVal formattedValue As Object, ByVal errorText As String, ByVal cellStyle As DataGridViewCellStyle, ByVal advancedBorderStyle As DataGridViewAdvancedBorderStyle, ByVal paintParts As DataGridViewPaintParts)

        Try

            cellBounds.Height -= DataGridView.RowTemplate.DividerHeight

            checkColors()
            ' Centres the text both horizontally and vertically within the cell.
            fmt.Alignment = StringAlignment.Center
            fmt.LineAlignment = StringAlignment.Center

            graphics.FillRectangle(backBr, cellBounds)
            graphics.DrawString(stake, fnt, Brushes.Blue, cellBounds, fmt)
            graphics.DrawRectangle(CType(DataGridView, StandardGrid).gridLinePen, cellBounds)

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Clears ReadOnly so the grid allows this cell to be edited.
    ''' </summary>
    Public Sub New()

        Me.ReadOnly = False

    End Sub

End Class

''' <summary>
''' Mirror of backStakeCell for the "Lay Stake" column, drawn in magenta.
''' </summary>
Friend Class layStakeCell
    Inherits DataGridViewTextBoxCell

    Private stake, prevStake As String

    Private backBr As SolidBrush = New SolidBrush(My.Settings.gridInterfaceBackColor)

    Private fnt As Font = New Font(My.Settings.gridFontName, My.Settings.gridFontSize)

    Private fmt As StringFormat = New StringFormat

    Event stakeChanged()

    ''' <summary>
    ''' Same row mapping and change test as backStakeCell.updateDisplay, reading "Lay Stake".
    ''' </summary>
    Public Sub updateDisplay(ByVal rowIndex As Integer)

        Dim tb = CType(DataGridView, StandardGrid).tb
        Dim r As Integer

        If tb.gridSortOrder.SelectedIndex = 0 Then
            r = rowIndex
        Else
            r = Val(tb.BetsData.DefaultView(rowIndex)("index").ToString)
        End If

        stake = tb.BetsData.Rows(r)("Lay Stake")

        If stake <> prevStake Then

            DataGridView.InvalidateCell(Me)

            ' As in backStakeCell, no event fires on the first fill or when the previous stake was
            ' empty.
            If prevStake <> "" Then RaiseEvent stakeChanged()

        End If

        prevStake = stake

    End Sub

    Private Sub checkColors()

        If backBr.Color <> My.Settings.gridInterfaceBackColor Then backBr = New SolidBrush(My.Settings.gridInterfaceBackColor)

    End Sub

    Protected Overrides Sub Paint(ByVal graphics As Graphics, ByVal clipBounds As Rectangle, ByVal cellBounds As Rectangle, ByVal rowIndex As Integer, ByVal cellState As DataGridViewElementStates, ByVal value As Object, ByVal formattedValue As Object, ByVal errorText As String, ByVal cellStyle As DataGridViewCellStyle, ByVal advancedBorderStyle As DataGridViewAdvancedBorderStyle, ByVal paintParts As DataGridViewPaintParts)

        Try

            cellBounds.Height -= DataGridView.RowTemplate.DividerHeight

            checkColors()
            Dim tb = CType(DataGridView, StandardGrid).tb
            fmt.Alignment = StringAlignment.Center
            fmt.LineAlignment = StringAlignment.Center

            graphics.FillRectangle(backBr, cellBounds)
            ' The text comes from the stake cached by updateDisplay, not from the value argument.
            graphics.DrawString(stake, fnt, Brushes.Magenta, cellBounds, fmt)
            graphics.DrawRectangle(CType(DataGridView, StandardGrid).gridLinePen, cellBounds)

        Catch ex As Exception

        End Try

    End Sub

    Public Sub New()

        Me.ReadOnly = False

    End Sub

End Class

''' <summary>
''' Small line chart of the row's back and lay price history, read directly from BetsData on every
''' paint rather than cached by an updateDisplay.
''' </summary>
Friend Class priceHistoryCell
    Inherits DataGridViewTextBoxCell

    Protected Overrides Sub Paint(ByVal graphics As Graphics, ByVal clipBounds As Rectangle, ByVal cellBounds As Rectangle, ByVal rowIndex As Integer, ByVal cellState As DataGridViewElementStates, ByVal value As Object, ByVal formattedValue As Object, ByVal errorText As String, ByVal cellStyle As DataGridViewCellStyle, ByVal advancedBorderStyle As DataGridViewAdvancedBorderStyle, ByVal paintParts As DataGridViewPaintParts)

        Try

            Dim i, c, w, d As Integer
            Dim v As Decimal

            Dim tb = CType(DataGridView, StandardGrid).tb

            cellBounds.Height -= DataGridView.RowTemplate.DividerHeight

            graphics.FillRectangle(Brushes.Black, cellBounds)

            Dim backPrices, layPrices As String

            ' Unlike the other cells, the sorted case reads the columns straight from the
            ' DefaultView row instead of going through its "index" column.
            If tb.gridSortOrder.SelectedIndex = 0 Then
                backPrices = tb.BetsData.Rows(rowIndex)("BackPrices").ToString
                layPrices = tb.BetsData.Rows(rowIndex)("LayPrices").ToString

            Else
                backPrices = tb.BetsData.DefaultView(rowIndex)("BackPrices").ToString
                layPrices = tb.BetsData.DefaultView(rowIndex)("LayPrices").ToString

            End If

            ' Largest price across both series, used to pick one vertical scale shared by the two
            ' lines.
            Dim maxOdds As Decimal = 0

            ' Prices are packed as fixed-width 7-character fields, so a 21-character string holds
            ' 3 prices, each sliced with Mid and converted by getVal.
            c = Len(backPrices) / 7

            ' A series with fewer than two prices is skipped here and below, since DrawLines needs
            ' at least two points.
            If c > 1 Then

                For i = 0 To c - 1

                    v = getVal(Mid(backPrices, i * 7 + 1, 7))
                    If maxOdds < v Then maxOdds = v

                Next

            End If

            c = Len(layPrices) / 7

            If c > 1 Then

                For i = 0 To c - 1

                    v = getVal(Mid(layPrices, i * 7 + 1, 7))
                    If maxOdds < v Then maxOdds = v

                Next

            End If

            ' Horizontal step between points, sized so about 99 steps span the cell; in a
            ' 198-pixel cell each point is 2 pixels right of the previous one.
            w = cellBounds.Width / 99

            Dim factor As Decimal
            ' The scale maps the top of the chosen price band to the cell height, e.g. height 30
            ' and maxOdds 4.2 fall in the 3 to 4.9 band, giving factor 6, so a price of 4.2 is
            ' plotted about 25 pixels above the bottom. With maxOdds 0 the factor is 0 and both
            ' lines lie along the bottom edge.
            Select Case maxOdds
                Case 0
                    factor = 0
                Case 1 To 2.98
                    factor = cellBounds.Height / 3
                Case 3 To 4.9
                    factor = cellBounds.Height / 5
                Case 5 To 9.8
                    factor = cellBounds.Height / 10
                Case 10 To 19.5
                    factor = cellBounds.Height / 20
                Case 20 To 95
                    factor = cellBounds.Height / 100
                Case 100 To 1000
                    factor = cellBounds.Height / 1000
            End Select

            ' The lay series is drawn first, so the back series drawn after it is on top where
            ' they overlap.
            Dim p1 As New Pen(My.Settings.layOddsColor)

            c = Len(layPrices) / 7

            If c > 1 Then

                Dim paths(c - 1) As Point
                d = 0

                For i = 0 To c - 1

                    paths(i).X = cellBounds.Left + d
                    ' Y is measured upward from the bottom edge; the Decimal result is converted
                    ' to the Integer coordinate on assignment.
                    paths(i).Y = cellBounds.Bottom - getVal(Mid(layPrices, i * 7 + 1, 7)) * factor

                    d += w

                Next

                graphics.DrawLines(p1, paths)

            End If

            p1.Dispose()
            ' The lay pen is disposed before a new pen is created for the back series.
            p1 = New Pen(My.Settings.backOddsColor)

            c = Len(backPrices) / 7

            If c > 1 Then

                Dim paths(c - 1) As Point
                d = 0

                For i = 0 To c - 1

                    paths(i).X = cellBounds.Left + d
                    paths(i).Y = cellBounds.Bottom - getVal(Mid(backPrices, i * 7 + 1, 7)) * factor

                    d += w

                Next

                graphics.DrawLines(p1, paths)

            End If
            p1.Dispose()

            graphics.DrawRectangle(CType(DataGridView, StandardGrid).gridLinePen, cellBounds)

        Catch ex As Exception

        End Try

    End Sub

End Class

''' <summary>
''' Cell showing the row's POM text over a background chosen by POMDirection.
''' </summary>
Friend Class womCell
    Inherits DataGridViewTextBoxCell

    ''' <summary>
    ''' Values cached by updateDisplay and used by Paint.
    ''' </summary>
    Private pom_, pomDirection_ As String

    Private backBr As SolidBrush = New SolidBrush(My.Settings.gridInterfaceBackColor)
    Private foreBr As SolidBrush = New SolidBrush(My.Settings.gridInterfaceForeColor)

    ''' <summary>
    ''' Reads POM and POMDirection for the display row and repaints only if either string changed;
    ''' the cache is updated only inside the test, which keeps it equal to what was last shown.
    ''' </summary>
    Public Sub updateDisplay(ByVal rowIndex As Integer)

        Dim tb = CType(DataGridView, StandardGrid).tb
        Dim pom, pomDirection As String

        If tb.gridSortOrder.SelectedIndex = 0 Then
            pom = tb.BetsData.Rows(rowIndex)("POM").ToString
            pomDirection = tb.BetsData.Rows(rowIndex)("POMDirection").ToString

        Else
            pom = tb.BetsData.DefaultView(rowIndex)("POM").ToString
            pomDirection = tb.BetsData.DefaultView(rowIndex)("POMDirection").ToString

        End If

        If pom <> pom_ Or pomDirection <> pomDirection_ Then

            pom_ = pom
            pomDirection_ = pomDirection

            DataGridView.InvalidateCell(Me)

        End If

    End Sub

    Protected Overrides Sub Paint(ByVal graphics As Graphics, ByVal clipBounds As Rectangle, ByVal cellBounds As Rectangle, ByVal rowIndex As Integer, ByVal cellState As DataGridViewElementStates, ByVal value As Object, ByVal formattedValue As Object, ByVal errorText As String, ByVal cellStyle As DataGridViewCellStyle, ByVal advancedBorderStyle As DataGridViewAdvancedBorderStyle, ByVal paintParts As DataGridViewPaintParts)

        Try

            cellBounds.Height -= DataGridView.RowTemplate.DividerHeight

            ' The cached brushes are recoloured in place from settings on every paint instead of
            ' being recreated.
            backBr.Color = My.Settings.gridInterfaceBackColor
            foreBr.Color = My.Settings.gridInterfaceForeColor

            ' The odds brushes, font and format are created per paint and disposed after the text
            ' is drawn.
            Dim backBrush As SolidBrush = New SolidBrush(My.Settings.backOddsColor)
            Dim layBrush As SolidBrush = New SolidBrush(My.Settings.layOddsColor)
            Dim fnt As Font = New Font(My.Settings.gridFontName, My.Settings.gridFontSize * 1.25)
            Dim fmt As StringFormat = New StringFormat

            fmt.Alignment = StringAlignment.Center
            fmt.LineAlignment = StringAlignment.Center

            ' "+" fills with the lay odds color, "-" with the back odds color, and any other
            ' value, including empty, with the interface background.
            Select Case pomDirection_
                Case "+"
                    graphics.FillRectangle(layBrush, cellBounds)
                Case "-"
                    graphics.FillRectangle(backBrush, cellBounds)
                Case Else
                    graphics.FillRectangle(backBr, cellBounds)
            End Select

            graphics.DrawString(pom_, fnt, foreBr, cellBounds, fmt)
            backBrush.Dispose()
            layBrush.Dispose()
            fnt.Dispose()
            fmt.Dispose()
            graphics.DrawRectangle(CType(DataGridView, StandardGrid).gridLinePen, cellBounds)

        Catch ex As Exception

        End Try

    End Sub

    Public Sub New()

    End Sub

End Class

''' <summary>
''' Cell that paints the grid's left arrow image, stretched to fill the cell.
''' </summary>
Friend Class decBackOddsCell
    Inherits DataGridViewTextBoxCell

    Private backBr As SolidBrush = New SolidBrush(My.Settings.gridInterfaceBackColor)

    Protected Overrides Sub Paint(ByVal graphics As Graphics, ByVal clipBounds As Rectangle, ByVal cellBounds As Rectangle, ByVal rowIndex As Integer, ByVal cellState As DataGridViewElementStates, ByVal value As Object, ByVal formattedValue As Object, ByVal errorText As String, ByVal cellStyle As DataGridViewCellStyle, ByVal advancedBorderStyle As DataGridViewAdvancedBorderStyle, ByVal paintParts As DataGridViewPaintParts)

        Try

            cellBounds.Height -= DataGridView.RowTemplate.DividerHeight

            Dim tb = CType(DataGridView, StandardGrid).tb

            ' Recoloured in place on each paint so a settings change shows without a new brush.
            backBr.Color = My.Settings.gridInterfaceBackColor

            graphics.FillRectangle(backBr, cellBounds)
            graphics.DrawImage(tb.leftArrow, cellBounds)
            graphics.DrawRectangle(CType(DataGridView, StandardGrid).gridLinePen, cellBounds)

        Catch ex As Exception

        End Try

    End Sub

End Class

''' <summary>
''' Cell that paints the grid's right arrow image, stretched to fill the cell.
''' </summary>
Friend Class incBackOddsCell
    Inherits DataGridViewTextBoxCell

    Private backBr As SolidBrush = New SolidBrush(My.Settings.gridInterfaceBackColor)

    Protected Overrides Sub Paint(ByVal graphics As Graphics, ByVal clipBounds As Rectangle, ByVal cellBounds As Rectangle, ByVal rowIndex As Integer, ByVal cellState As DataGridViewElementStates, ByVal value As Object, ByVal formattedValue As Object, ByVal errorText As String, ByVal cellStyle As DataGridViewCellStyle, ByVal advancedBorderStyle As DataGridViewAdvancedBorderStyle, ByVal paintParts As DataGridViewPaintParts)

        Try

            cellBounds.Height -= DataGridView.RowTemplate.DividerHeight

            Dim tb = CType(DataGridView, StandardGrid).tb

            backBr.Color = My.Settings.gridInterfaceBackColor

            graphics.FillRectangle(backBr, cellBounds)
            graphics.DrawImage(tb.rightArrow, cellBounds)
            graphics.DrawRectangle(CType(DataGridView, StandardGrid).gridLinePen, cellBounds)

        Catch ex As Exception

        End Try

    End Sub

End Class

''' <summary>
''' Paints exactly as decBackOddsCell does, with the left arrow image stretched over the cell.
''' </summary>
Friend Class decLayOddsCell
    Inherits DataGridViewTextBoxCell

    Private backBr As SolidBrush = New SolidBrush(My.Settings.gridInterfaceBackColor)

    Protected Overrides Sub Paint(ByVal graphics As Graphics, ByVal clipBounds As Rectangle, ByVal cellBounds As Rectangle, ByVal rowIndex As Integer, ByVal cellState As DataGridViewElementStates, ByVal value As Object, ByVal formattedValue As Object, ByVal errorText As String, ByVal cellStyle As DataGridViewCellStyle, ByVal advancedBorderStyle As DataGridViewAdvancedBorderStyle, ByVal paintParts As DataGridViewPaintParts)

        Try

            cellBounds.Height -= DataGridView.RowTemplate.DividerHeight

            Dim tb = CType(DataGridView, StandardGrid).tb

            backBr.Color = My.Settings.gridInterfaceBackColor

            graphics.FillRectangle(backBr, cellBounds)
            graphics.DrawImage(tb.leftArrow, cellBounds)
            graphics.DrawRectangle(CType(DataGridView, StandardGrid).gridLinePen, cellBounds)

        Catch ex As Exception

        End Try

    End Sub

End Class
