''' <summary>
''' Course pars chart of a tracked race, shown inside the course map window: one bar per runner,
''' in running order, for how far its speed is above (green) or below (red) the course par.
''' </summary>
Public Class CoursePars
    Inherits Form

    Public marketId As String
    Private tpdMarket As TPDMarket
    Private selectedRunner As TPDRunner

    Public Sub New()
        DoubleBuffered = True
        FormBorderStyle = FormBorderStyle.None
        BackColor = Color.Black
        ForeColor = Color.White
    End Sub

    ''' <summary>
    ''' Shows the runners of market; selectedRunner, when given, is drawn framed.
    ''' </summary>
    Public Sub setData(ByVal market As TPDMarket, ByVal selectedRunner_ As TPDRunner)
        ' Only stores the data and requests a repaint; OnPaint reads tpdMarket and selectedRunner
        ' each time it draws.
        tpdMarket = market
        selectedRunner = selectedRunner_
        Invalidate()
    End Sub

    Protected Overrides Sub OnResize(e As EventArgs)
        MyBase.OnResize(e)
        Invalidate()
    End Sub

    Protected Overrides Sub OnPaint(e As PaintEventArgs)
        MyBase.OnPaint(e)
        If IsNothing(tpdMarket) OrElse tpdMarket.runners.Count = 0 Then Exit Sub
        Dim runners As New List(Of TPDRunner)(tpdMarket.runners.Values)
        ' Rows go top to bottom in running order, not in the dictionary's order.
        runners.Sort(Function(a, b) a.runningOrder.CompareTo(b.runningOrder))
        ' Starting at 0.1 keeps the division below from being by zero when every runner is exactly
        ' on par; otherwise the runner furthest from par sets full bar length. Example: gaps 2 and
        ' -1 give maxDiff 2, so the -1 runner's bar is half length, to the left.
        Dim maxDiff As Decimal = 0.1D
        For Each r In runners
            maxDiff = Math.Max(maxDiff, Math.Abs(r.speed - r.speedCoursePar))
        Next
        ' At least 12 pixels a row, so with many runners the last rows can fall below the form's
        ' bottom.
        Dim rowHeight As Single = Math.Max(12.0F, CSng(ClientSize.Height / runners.Count))
        Dim nameWidth As Single = 120
        ' Example: width 520 gives mid 320 and half 195, the bar space right of the 120-pixel name
        ' column.
        Dim mid As Single = nameWidth + (ClientSize.Width - nameWidth) / 2
        Dim half As Single = (ClientSize.Width - nameWidth) / 2 - 5
        Using f As New Font("Arial", 8), textBrush As New SolidBrush(ForeColor)
            For i = 0 To runners.Count - 1
                Dim r As TPDRunner = runners(i)
                Dim y As Single = i * rowHeight
                e.Graphics.DrawString(r.saddleCloth & " " & r.horseName, f, textBrush, New RectangleF(0, y, nameWidth, rowHeight))
                Dim diff As Decimal = r.speed - r.speedCoursePar
                Dim len As Single = CSng(diff / maxDiff) * half
                ' A negative length starts the rectangle left of mid, with a positive width.
                Dim bar As RectangleF = If(len >= 0, New RectangleF(mid, y + 2, len, rowHeight - 4), New RectangleF(mid + len, y + 2, -len, rowHeight - 4))
                e.Graphics.FillRectangle(If(diff >= 0, Brushes.Green, Brushes.Red), bar)
                ' Matched by selection id, so a different TPDRunner object for the same runner is
                ' framed too.
                If Not IsNothing(selectedRunner) AndAlso selectedRunner.selectionId = r.selectionId Then
                    e.Graphics.DrawRectangle(Pens.Yellow, 0, y, ClientSize.Width - 1, rowHeight - 1)
                End If
            Next
            ' Drawn after the bars so the par line stays visible over them.
            e.Graphics.DrawLine(Pens.Gray, mid, 0, mid, ClientSize.Height)
        End Using
    End Sub
End Class
