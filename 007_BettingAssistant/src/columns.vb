' Supplies custom DataGrid column styles and a DataGrid subclass for displaying bet and selection
' rows. The text and picture columns look up the owning myGrid through
' DataGridTableStyle.DataGrid, and some read the betfairTabPage stored in the grid's Tag to decide
' labels and layout. They skip drawing while the grid's suspendPaint is set. That property toggles
' WM_SETREDRAW on the grid and refreshes it when cleared. Several columns read sibling fields
' through the bound DataTable's DefaultView by row number rather than through their own mapping.
' The Edit and editing overrides are empty, which keeps every cell display-only.
Imports System.Windows.Forms

Public Class betsTextBoxColumn
    Inherits DataGridTextBoxColumn

    ''' <summary>
    ''' For line markets the "Odds" header is replaced at read time by the tab page's
    ''' lineMarketUnit. Every other header, and any failure such as a grid that is not a myGrid or a
    ''' Tag that is not a betfairTabPage, falls back to the stored header.
    ''' </summary>
    Public Overrides Property HeaderText() As String
        Get
            Try
                Dim tp As betfairTabPage = CType(CType(Me.DataGridTableStyle.DataGrid, myGrid).Tag, betfairTabPage)
                If Not tp.lineMarket Then
                    Return MyBase.HeaderText
                Else
                    If MyBase.HeaderText = "Odds" Then
                        Return tp.lineMarketUnit
                    Else
                        Return MyBase.HeaderText
                    End If
                End If
            Catch ex As Exception
                Return MyBase.HeaderText
            End Try
        End Get

        Set(ByVal Value As String)
            ' Only the base value is stored, so the substitution above happens on each read and
            ' the stored header stays "Odds".
            MyBase.HeaderText = Value
        End Set

    End Property

    ''' <summary>
    ''' Chooses the text and colours from the column's MappingName and then draws the cell. The
    ''' brushes are ByVal parameters, so reassigning them only affects this call. Any exception is
    ''' swallowed by the empty Catch, which can leave the cell unpainted.
    ''' </summary>
    Protected Overrides Sub Paint(ByVal graph As System.Drawing.Graphics, ByVal rectbounds As System.Drawing.Rectangle, ByVal curmngrSrc As System.Windows.Forms.CurrencyManager, ByVal RowNumber As Integer, ByVal ForeColorBrush As System.Drawing.Brush, ByVal BackColorBrush As System.Drawing.Brush, ByVal AlignmentRight As Boolean)
        'draw this columns cell for the specified row!
        Try
            Dim g As myGrid = CType(Me.DataGridTableStyle.DataGrid, myGrid)
            Dim tp As betfairTabPage = g.Tag
            ' While painting is suspended the method leaves before creating any brushes, so
            ' nothing needs disposing on this path.
            If g.suspendPaint Then
                Exit Try
            End If
            Dim t As String
            ' Colour brushes from settings are created per cell and disposed at the end of the
            ' Try.
            Dim st As SolidBrush = New SolidBrush(My.Settings.betsManagerBackColor)
            Dim ft As SolidBrush = New SolidBrush(My.Settings.betsManagerForeColor)
            Dim dt As DataTable = CType(Me.DataGridTableStyle.DataGrid.DataSource, DataTable)
            t = Me.GetColumnValueAtRow(curmngrSrc, RowNumber).ToString
            Select Case MyBase.MappingName
                Case Is = "Date/time"
                    Dim dt1 As Date = GetColumnValueAtRow(curmngrSrc, RowNumber)
                    ' Each part is zero-padded by D2 or D4, so 5 becomes "05". This gives
                    ' day/month/year hours:minutes:seconds regardless of the current culture.
                    t = dt1.Day.ToString("D2") & "/" & dt1.Month.ToString("D2") & "/" & dt1.Year.ToString("D4") & " " & dt1.Hour.ToString("D2") & ":" & dt1.Minute.ToString("D2") & ":" & dt1.Second.ToString("D2")
                    BackColorBrush = st
                    ForeColorBrush = ft
                Case Is = "Delete"
                    BackColorBrush = Brushes.Red
                    ForeColorBrush = Brushes.White
                Case Is = "Matched"
                    ' Only "U" and "F" get their own colours. Any other matched value keeps the
                    ' brushes the grid passed in.
                    If t = "U" Then
                        BackColorBrush = Brushes.Orange
                        ForeColorBrush = Brushes.Black
                    End If
                    If t = "F" Then
                        BackColorBrush = Brushes.LightGreen
                        ForeColorBrush = Brushes.Black
                    End If
                Case Is = "Type"
                    ' On binary markets the labels and colours are swapped: "B" is shown as "Sell"
                    ' in pink and "L" as "Buy" in blue. Non-binary markets show "B" in blue and
                    ' "L" in pink with the raw letter.
                    If t = "B" Then
                        If Not tp.binaryMarket Then
                            BackColorBrush = Brushes.LightBlue
                            ForeColorBrush = Brushes.Black
                        Else
                            BackColorBrush = Brushes.LightPink
                            ForeColorBrush = Brushes.Black
                            t = "Sell"
                        End If
                    End If
                    ' This check runs after t may already have become "Sell", which cannot equal
                    ' "L", so one cell is never handled by both branches.
                    If t = "L" Then
                        If Not tp.binaryMarket Then
                            BackColorBrush = Brushes.LightPink
                            ForeColorBrush = Brushes.Black
                        Else
                            BackColorBrush = Brushes.LightBlue
                            ForeColorBrush = Brushes.Black
                            t = "Buy"
                        End If
                    End If
                Case Is = "Profit"
                    ' Profit cells take the settings colours here. On binary markets the values
                    ' actually drawn are computed in the split-cell branch further down.
                    BackColorBrush = st
                    ForeColorBrush = ft
                    If tp.binaryMarket Then
                        Dim vodds As Decimal = getVal(dt.DefaultView.Item(RowNumber)("odds").ToString)
                        Dim vstake As Decimal = getVal(dt.DefaultView.Item(RowNumber)("stake").ToString)
                        Dim vType As String = dt.DefaultView.Item(RowNumber)("Type").ToString
                        Dim buyProfit As Decimal
                        Dim layProfit As Decimal
                        Select Case vType
                            Case Is = "B"
                                buyProfit = vodds * vstake
                                layProfit = -((100 - vodds) * vstake)
                            Case Is = "L"
                                layProfit = (100 - vodds) * vstake
                                buyProfit = -(vodds * vstake)
                        End Select
                    End If
                Case Is = "Ref"
                    ' A Ref starting with "PENDING" is cut to just that word, so "PENDING42" shows
                    ' as "PENDING". Mid on a shorter string returns the whole string instead of
                    ' throwing.
                    If Mid(t, 1, 7) = "PENDING" Then
                        t = "PENDING"
                    End If
                    BackColorBrush = st
                    ForeColorBrush = ft
                Case Is = "Odds"
                    ' The text comes from the row's "odds" field, read through the DefaultView and
                    ' converted by getVal, not from this column's own value. It is then shown with
                    ' two decimals, so 2.5 becomes "2.50". Row numbers are assumed to follow the
                    ' view's order.
                    t = FormatNumber(getVal(dt.DefaultView.Item(RowNumber)("odds").ToString), 2)
                    BackColorBrush = st
                    ForeColorBrush = ft
                Case Else
                    BackColorBrush = st
                    ForeColorBrush = ft
            End Select
            ' Non-binary markets draw left-aligned, vertically centred text. Overlong text gets an
            ' ellipsis, and LineLimit drops any line that would only partly fit.
            If Not tp.binaryMarket Then
                graph.FillRectangle(BackColorBrush, rectbounds)
                Dim sf As New StringFormat()
                sf.Alignment = StringAlignment.Near
                sf.LineAlignment = StringAlignment.Center
                sf.Trimming = StringTrimming.EllipsisCharacter
                sf.FormatFlags = StringFormatFlags.LineLimit
                graph.DrawString(t, g.Font, ForeColorBrush, rectbounds, sf)
                sf.Dispose()
            Else
                ' On binary markets the other columns are drawn with the default layout from the
                ' top-left corner, with no trimming.
                If MyBase.MappingName <> "Profit" Then
                    graph.FillRectangle(BackColorBrush, rectbounds)
                    graph.DrawString(t, g.Font, ForeColorBrush, rectbounds)
                Else
                    ' The profit cell is split into two halves. CInt rounds a .5 result to even,
                    ' so a width of 100 gives halves of 50 at X and X+50, while a width of 81
                    ' gives halves of 40.
                    Dim rect1 As New Rectangle(rectbounds.X, rectbounds.Y, CInt(rectbounds.Width / 2), rectbounds.Height)
                    Dim rect2 As New Rectangle(rectbounds.X + CInt(rectbounds.Width / 2), rectbounds.Y, CInt(rectbounds.Width / 2), rectbounds.Height)
                    ' The left half is filled with the back-odds colour and the right half with
                    ' the lay-odds colour.
                    Dim br1 As Brush = New SolidBrush(My.Settings.backOddsColor)
                    Dim br2 As Brush = New SolidBrush(My.Settings.layOddsColor)
                    graph.FillRectangle(br1, rect1)
                    graph.FillRectangle(br2, rect2)
                    Dim buyProfit As Decimal
                    Dim layProfit As Decimal
                    Try
                        ' Both profits stay 0 if the row lookup fails or the type is neither "B"
                        ' nor "L", because the inner Catch swallows the error.
                        Dim vodds As Decimal = getVal(dt.DefaultView.Item(RowNumber)("odds").ToString)
                        Dim vstake As Decimal = getVal(dt.DefaultView.Item(RowNumber)("stake").ToString)
                        Dim vType As String = dt.DefaultView.Item(RowNumber)("Type").ToString
                        Select Case vType
                            ' For a "B" at odds 40 with stake 2, buy profit is 40*2 = 80 and lay
                            ' profit is -(100-40)*2 = -120. An "L" gives the same numbers with the
                            ' signs reversed.
                            Case Is = "B"
                                buyProfit = vodds * vstake
                                layProfit = -((100 - vodds) * vstake)
                            Case Is = "L"
                                layProfit = (100 - vodds) * vstake
                                buyProfit = -(vodds * vstake)
                        End Select
                    Catch ex As Exception
                    End Try
                    ' Lay profit goes in the left half and buy profit in the right, each drawn red
                    ' when negative and black otherwise.
                    If layProfit < 0 Then
                        ForeColorBrush = Brushes.Red
                    Else
                        ForeColorBrush = Brushes.Black
                    End If
                    ' A small fixed font is created for each profit cell and disposed right after
                    ' both values are drawn.
                    Dim profitFont As New Font("Arial", 8)
                    graph.DrawString(FormatNumber(layProfit, 2), profitFont, ForeColorBrush, rect1)
                    If buyProfit < 0 Then
                        ForeColorBrush = Brushes.Red
                    Else
                        ForeColorBrush = Brushes.Black
                    End If
                    graph.DrawString(FormatNumber(buyProfit, 2), profitFont, ForeColorBrush, rect2)
                    profitFont.Dispose()
                    br1.Dispose()
                    br2.Dispose()
                End If
            End If
            st.Dispose()
            ft.Dispose()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' The empty override stops the text box editor from appearing, so these cells cannot be edited
    ''' in place.
    ''' </summary>
    Protected Overrides Sub Edit(ByVal source As System.Windows.Forms.CurrencyManager, _
         ByVal rowNum As Integer, ByVal bounds As System.Drawing.Rectangle, ByVal [readOnly] As Boolean, _
         ByVal instantText As String, ByVal cellIsVisible As Boolean)
    End Sub

End Class

Public Class oddsChangeTextBoxColumn
    Inherits DataGridTextBoxColumn

    ''' <summary>
    ''' Always draws on light grey in black, ignoring the brushes passed in, and uses the Wingdings
    ''' font. The text is shortened to the number of characters estimated to fit the cell width.
    ''' </summary>
    Protected Overrides Sub Paint(ByVal graph As System.Drawing.Graphics, ByVal rectbounds As System.Drawing.Rectangle, ByVal curmngrSrc As System.Windows.Forms.CurrencyManager, ByVal RowNumber As Integer, ByVal ForeColorBrush As System.Drawing.Brush, ByVal BackColorBrush As System.Drawing.Brush, ByVal AlignmentRight As Boolean)
        'draw this columns cell for the specified row!
        Dim wdFont As New Font("Wingdings", 8)
        BackColorBrush = Brushes.LightGray
        ForeColorBrush = Brushes.Black
        Try
            Dim maxWidth As Integer
            ' The width of one Wingdings "c", measured typographically and rounded up, serves as
            ' the per-character width for every character.
            maxWidth = CInt(Math.Ceiling(graph.MeasureString("c", wdFont, 20, StringFormat.GenericTypographic).Width))
            Dim txt As String = Me.GetColumnValueAtRow(curmngrSrc, RowNumber).ToString
            ' For example, a cell 50 wide with a character width of 11 allows Floor(4.54) = 4
            ' characters, while a 3-character value stays at 3.
            Dim maxChars As Integer = CInt(Math.Floor(Math.Min(txt.Length, rectbounds.Width / maxWidth)))
            graph.FillRectangle(BackColorBrush, rectbounds)
            ' The text is drawn at a point 2 pixels below the cell top rather than inside the
            ' rectangle, so it is not clipped to the cell.
            graph.DrawString(txt.Substring(0, maxChars), wdFont, ForeColorBrush, rectbounds.X, rectbounds.Y + 2)
        Catch ex As Exception
        Finally
            ' The font is disposed in Finally, so it is released on both the normal and the
            ' exception path.
            wdFont.Dispose()
        End Try
    End Sub

    Protected Overrides Sub Edit(ByVal source As System.Windows.Forms.CurrencyManager, _
         ByVal rowNum As Integer, ByVal bounds As System.Drawing.Rectangle, ByVal [readOnly] As Boolean, _
         ByVal instantText As String, ByVal cellIsVisible As Boolean)
    End Sub

End Class

Public Class myGrid
    Inherits System.Windows.Forms.DataGrid

    ''' <summary>
    ''' Holds the most recent vertical scroll arguments that passed through the GridVScrolled
    ''' override, so a caller can replay them with doScroll.
    ''' </summary>
    Public lastScrollEvent As ScrollEventArgs
    ''' <summary>
    ''' Public backing field: writing it directly skips the WM_SETREDRAW toggling done by the
    ''' suspendPaint property.
    ''' </summary>
    Public suspendPaint_ As Boolean = False
    Public cellRow, cellCol As Integer

    ''' <summary>
    ''' Win32 SendMessage used with WM_SETREDRAW (11). A wParam of False stops the window from
    ''' redrawing and True allows it again.
    ''' </summary>
    <System.Runtime.InteropServices.DllImport("user32.dll", EntryPoint:="SendMessage", CharSet:=System.Runtime.InteropServices.CharSet.Auto, SetLastError:=True)> _
    Private Shared Function SendMessage(ByVal hWnd As IntPtr, ByVal wMsg As Integer, ByVal wParam As Boolean, ByVal lParam As Integer) As Integer
    End Function
    Private Const WM_SETREDRAW As Integer = 11

    Sub New()
        MyBase.New()
        Me.DoubleBuffered = True
    End Sub

    ''' <summary>
    ''' Reading Handle creates the window handle if it does not exist yet. Any failure is ignored,
    ''' leaving drawing enabled.
    ''' </summary>
    Public Sub SuspendDrawing(ByVal parent As Control)
        Try
            SendMessage(parent.Handle, WM_SETREDRAW, False, 0)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Refresh is needed after re-enabling redraw because changes made while redraw was off were
    ''' never painted.
    ''' </summary>
    Public Sub ResumeDrawing(ByVal parent As Control)
        Try
            SendMessage(parent.Handle, WM_SETREDRAW, True, 0)
            parent.Refresh()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Setting the same value again does nothing, so suspends do not nest: one False resumes
    ''' drawing however many times True was set. The column Paint methods also check this flag and
    ''' skip their cells while it is True.
    ''' </summary>
    Public Property suspendPaint() As Boolean
        Get
            Return suspendPaint_
        End Get
        Set(ByVal value As Boolean)
            If suspendPaint_ = value Then Exit Property
            suspendPaint_ = value
            If suspendPaint_ Then
                SuspendDrawing(Me)
            Else
                ResumeDrawing(Me)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Reads and writes the Value of the grid's protected vertical scroll bar.
    ''' </summary>
    Public Property vScrollPos() As Integer
        Get
            Return MyBase.VertScrollBar.Value
        End Get
        Set(ByVal value As Integer)
            MyBase.VertScrollBar.Value = value
        End Set
    End Property

    ''' <summary>
    ''' Calls the base handler directly with a new value of 0, which bypasses this class's override,
    ''' so lastScrollEvent is not updated.
    ''' </summary>
    Public Sub scrollToTop()
        Dim se As ScrollEventArgs = New ScrollEventArgs(ScrollEventType.LargeIncrement, 0)
        MyBase.GridVScrolled(Me, se)
    End Sub

    Public Sub setDoubleBuffered()
        Me.DoubleBuffered = True
    End Sub

    Public ReadOnly Property hScrollPos() As Integer
        Get
            Return MyBase.HorizScrollBar.Value
        End Get
    End Property

    ''' <summary>
    ''' Records the event before delegating, so the last user or programmatic scroll can be replayed
    ''' later.
    ''' </summary>
    Protected Overrides Sub GridVScrolled(ByVal sender As Object, ByVal se As System.Windows.Forms.ScrollEventArgs)
        lastScrollEvent = se
        MyBase.GridVScrolled(sender, se)
    End Sub

    ''' <summary>
    ''' Replays a scroll through the base handler, for example the saved lastScrollEvent. Exceptions
    ''' are ignored, so an out-of-range value just leaves the position unchanged.
    ''' </summary>
    Public Sub doScroll(ByVal se As ScrollEventArgs)

        Try
            MyBase.GridVScrolled(Me, se)
        Catch ex As Exception
        End Try

    End Sub
    ''' <summary>
    ''' Both overloads are empty, so the grid does no start-of-edit work when a column reports that
    ''' it began editing.
    ''' </summary>
    Protected Overrides Sub ColumnStartedEditing(ByVal bounds As System.Drawing.Rectangle)

    End Sub

    Protected Overrides Sub ColumnStartedEditing(ByVal editingControl As System.Windows.Forms.Control)

    End Sub

    ''' <summary>
    ''' Selecting the grid through this overload does nothing.
    ''' </summary>
    Protected Overrides Sub [Select](ByVal directed As Boolean, ByVal forward As Boolean)

    End Sub

    ''' <summary>
    ''' Exceptions from the base painting are swallowed, so one failed paint does not escape the
    ''' paint cycle.
    ''' </summary>
    Protected Overrides Sub OnPaint(ByVal pe As System.Windows.Forms.PaintEventArgs)
        Try
            MyBase.OnPaint(pe)
        Catch ex As Exception
        End Try
    End Sub

End Class

Public Class ColoredBoolColumn
    Inherits DataGridBoolColumn

    ''' <summary>
    ''' Ignores the brushes passed in and fills with the settings back colour. It draws only a tick
    ''' when the value is True, and Nothing or DBNull count as unchecked.
    ''' </summary>
    Protected Overrides Sub Paint(ByVal g As Graphics, ByVal bounds As Rectangle, ByVal source As CurrencyManager, ByVal rowNum As Integer, ByVal backBrush As Brush, ByVal foreBrush As Brush, ByVal alignToRight As Boolean)

        Using bgBrush As New SolidBrush(My.Settings.betsManagerBackColor)
            g.FillRectangle(bgBrush, bounds)
        End Using
        
        Dim val As Object = Me.GetColumnValueAtRow(source, rowNum)
        Dim isChecked As Boolean = False

        If val IsNot Nothing AndAlso Not Convert.IsDBNull(val) Then
            isChecked = Convert.ToBoolean(val)
        End If

        If isChecked Then
            Using tickPen As New Pen(My.Settings.betsManagerForeColor, 2)
                drawTickLines(g, bounds, tickPen)
            End Using
        End If
    End Sub

    Private Sub drawTickLines(ByVal g As Graphics, ByVal bounds As Rectangle, ByVal pen As Pen)
        ' The Graphics object is shared with other cells, so its smoothing and compositing
        ' settings are saved here and restored after drawing.
        Dim oldSmoothingMode As Drawing2D.SmoothingMode = g.SmoothingMode
        Dim oldCompositingQuality As Drawing2D.CompositingQuality = g.CompositingQuality

        g.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
        g.CompositingQuality = Drawing2D.CompositingQuality.HighQuality

        ' The tick points are fractions of the cell. For a 20x20 cell at the origin the lines run
        ' (5,11) to (9,15) to (16,5).
        Dim p1x As Single = bounds.Left + (bounds.Width * 0.25F)
        Dim p1y As Single = bounds.Top + (bounds.Height * 0.55F)
        Dim p2x As Single = bounds.Left + (bounds.Width * 0.45F)
        Dim p2y As Single = bounds.Top + (bounds.Height * 0.75F)
        Dim p3x As Single = bounds.Left + (bounds.Width * 0.8F)
        Dim p3y As Single = bounds.Top + (bounds.Height * 0.25F)

        g.DrawLine(pen, p1x, p1y, p2x, p2y)
        g.DrawLine(pen, p2x, p2y, p3x, p3y)

        g.SmoothingMode = oldSmoothingMode
        g.CompositingQuality = oldCompositingQuality
    End Sub

End Class

Public Class pictureColumn
    Inherits DataGridColumnStyle

    ''' <summary>
    ''' selecNames and imageList are parallel: the name at index i selects the image at index i.
    ''' </summary>
    Public imageList As ImageList
    Public selecNames() As String

    Private Image As Image
    Private bBackcolor As Brush
    Private bForeColor As Brush
    Private bRightToLeft As Boolean

    ''' <summary>
    ''' When imageList is Nothing the exception is swallowed and the function returns the default
    ''' Size of 0 by 0. The height functions below behave the same way and return 0.
    ''' </summary>
    Protected Overrides Function GetPreferredSize(ByVal g As Graphics, ByVal value As Object) As System.Drawing.Size
        Try
            Return imageList.ImageSize
        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' There is nothing to save, so every commit reports success.
    ''' </summary>
    Protected Overrides Function Commit(ByVal dataSource As System.Windows.Forms.CurrencyManager, ByVal rowNum As Integer) As Boolean
        Return True
    End Function

    Protected Overrides Sub Abort(ByVal rowNum As Integer)
        Invalidate()
    End Sub

    Protected Overrides Function GetMinimumHeight() As Integer
        Try
            Return imageList.ImageSize.Height
        Catch ex As Exception
        End Try
    End Function

    Protected Overrides Function GetPreferredHeight(ByVal g As System.Drawing.Graphics, ByVal value As Object) As Integer
        Try
            Return imageList.ImageSize.Height
        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' Nothing at all is drawn, not even the background, unless showSilksPref is set. imageList
    ''' must be assigned before painting, because the rectangle below is built outside any Try.
    ''' </summary>
    Protected Overrides Sub Paint(ByVal g As System.Drawing.Graphics, ByVal bounds As System.Drawing.Rectangle, ByVal source As System.Windows.Forms.CurrencyManager, ByVal rowNum As Integer, ByVal backBrush As System.Drawing.Brush, ByVal foreBrush As System.Drawing.Brush, ByVal alignToRight As Boolean)
        Dim dt As DataTable

        ' The image is drawn at its own size from the cell's top-left corner and is not scaled to
        ' the cell.
        Dim r As Rectangle = New Rectangle(bounds.Location, imageList.ImageSize)

        If showSilksPref Then
            Try
                ' The grid must be a myGrid and its DataSource a DataTable. Otherwise the
                ' conversion throws and the cell is left unpainted.
                Dim dg As myGrid = Me.DataGridTableStyle.DataGrid
                dt = dg.DataSource
                If dg.suspendPaint Then
                    Exit Try
                End If
                g.FillRectangle(backBrush, bounds)

                If Not IsNothing(selecNames) And imageList.Images.Count > 0 Then
                    ' The row is looked up through the table's DefaultView, so it follows the view's sort.
                    Dim selectionName As String = CStr(dt.DefaultView.Item(rowNum)("Selection"))
                    Dim i As Integer
                    ' The search is linear and the first matching name wins. If no name matches,
                    ' only the background is drawn.
                    For i = 0 To selecNames.Length - 1
                        If selecNames(i) = selectionName Then
                            ' The image held in the field is disposed before it is replaced, so at
                            ' most one drawn image is kept between calls.
                            If Image IsNot Nothing Then Image.Dispose()
                            Image = imageList.Images(i)
                            g.DrawImage(Image, r)
                            Exit For
                        End If
                    Next
                End If
            Catch ex As Exception
            End Try
        End If
    End Sub

    ''' <summary>
    ''' These shorter Paint overloads are empty, so only the full overload above draws anything.
    ''' </summary>
    Protected Overrides Sub Paint(ByVal g As System.Drawing.Graphics, ByVal bounds As System.Drawing.Rectangle, ByVal source As System.Windows.Forms.CurrencyManager, ByVal rowNum As Integer)

    End Sub

    Protected Overrides Sub Paint(ByVal g As System.Drawing.Graphics, ByVal bounds As System.Drawing.Rectangle, ByVal source As System.Windows.Forms.CurrencyManager, ByVal rowNum As Integer, ByVal alignToRight As Boolean)

    End Sub
    

    Protected Overrides Sub Edit(ByVal source As System.Windows.Forms.CurrencyManager, _
         ByVal rowNum As Integer, ByVal bounds As System.Drawing.Rectangle, ByVal [readOnly] As Boolean, _
         ByVal instantText As String, ByVal cellIsVisible As Boolean)

        'Edit control is not used for this column' 

    End Sub


    Public Property BackColor() As Brush
        Get
            Return bBackcolor
        End Get
        Set(ByVal Value As Brush)
            bBackcolor = Value
        End Set
    End Property

    Public Property ForeColor() As Brush
        Get
            Return bForeColor
        End Get
        Set(ByVal Value As Brush)
            bForeColor = Value
        End Set
    End Property


    Overloads Property RightToLeft() As Boolean
        Get
            Return bRightToLeft
        End Get
        Set(ByVal Value As Boolean)
            bRightToLeft = Value
        End Set
    End Property

   
End Class
