Imports System.Drawing.Drawing2D

Partial Public Class Chart
    Inherits UserControl

    Friend WithEvents PictureBox1 As ChartPictureBox

    Private graphType As Byte
    Private rightBorder As Integer

    Private bollUpper1() As PointF
    Private bollLower1() As PointF
    Private bollMiddle1() As PointF

    Private bollPolygon() As PointF

    'The information on display
    Private candleInfoDisplayed As Integer

    'Variables used with Candle Info
    Private candleInfoRect As Rectangle, candleInfo As String

    'Mouse move variables
    Private mouseMovePrevX As Integer, mouseMovePrevY As Integer

    Private Sub PictureBox1_MouseMove(ByVal sender As Object, ByVal e As MouseEventArgs)
        Try
            If IsNothing(priceHistory) Then Exit Sub
            ' The previous position is stored only at the end, so an early exit keeps the old one.
            If e.X = mouseMovePrevX And e.Y = mouseMovePrevY Then Exit Sub
            If IsNothing(priceHistory(idx)) Then Exit Sub

            Dim cand As Candle, canFnd As Boolean, candleIdx As Integer

            'Do a check of the Regions from newest to oldest to get the current candle mouse is over
            '(NOTE: Dont set candleIdx to -1 yet as that would clash with NO candle found)
            For candleIdx = 0 To priceHistory(idx).candles.Count - 2
                cand = CType(priceHistory(idx).candles(candleIdx), Candle)
                If e.X >= cand.region.X And e.X <= cand.region.X + cand.region.Width _
                    And e.Y >= cand.region.Y And e.Y <= cand.region.Y + cand.region.Height Then

                    'Found the Candle
                    Dim alreadyDisplayed As Boolean = (candleInfoDisplayed = candleIdx)
                    candleInfoDisplayed = candleIdx
                    canFnd = True

                    'Set the display candleinfoRect Variable (ensure its on the Picturebox bounds)
                    Dim x, y As Integer
                    x = e.X + 5
                    y = e.Y - 70
                    ' Keeps the 120 pixel box inside the right edge. For Right = 500 and e.X =
                    ' 450, x becomes 380.
                    If x + 120 > PictureBox1.Bounds.Right Then x = PictureBox1.Bounds.Right - 120
                    If y < PictureBox1.Bounds.Y Then y = PictureBox1.Bounds.Y
                    candleInfoRect = New Rectangle(x, y, 120, 100)

                    'Set the candle details information
                    candleInfo = Format(cand.openTime, "HH:mm:ss") & " to " & Format(cand.closeTime, "HH:mm:ss") _
                        & vbLf & "Open:" & cand.openPrice _
                        & vbLf & "Close:" & cand.closePrice _
                        & vbLf & "High:" & cand.hiPrice _
                        & vbLf & "Low:" & cand.lowPrice

                    ' And binds tighter than Or, so this reads as (candleMACD with graphType 2) or
                    ' (ohlcMACD with graphType 3). The MACD line is the fast EMA minus the slow
                    ' EMA.
                    If My.Settings.candleMACD And graphType = 2 Or My.Settings.ohlcMACD And graphType = 3 Then
                        candleInfo &= vbLf & "MACD:" & Format(Math.Round(cand.macdEMAFast - cand.macdEMASlow, 3), "0.000") _
                                  & vbLf & "MACD AVG:" & Format(Math.Round(cand.macdEMA, 3), "0.000")
                    End If

                    ' Skipping Refresh here avoids a repaint on every move within the same candle.
                    If alreadyDisplayed Then
                        Exit For 'Can exit as it is already showing these details
                    Else
                        PictureBox1.Refresh()
                        Exit For
                    End If
                End If
            Next

            ' Clears and repaints only when a box was showing.
            If canFnd = False And candleInfoDisplayed <> -1 Then
                candleInfoDisplayed = -1
                candleInfo = ""
                PictureBox1.Refresh()
            End If

            mouseMovePrevX = e.X
            mouseMovePrevY = e.Y
        Catch ex As Exception
        End Try

    End Sub

    Private Sub drawBollingerBands(ByVal g As Graphics, ByVal clipRectangle As Rectangle, ByVal firstRecordedTime As Date,
                                   ByVal xFactor As Decimal, ByVal yFactor As Decimal, ByVal indHeight As Integer)
        Dim i As Integer, pathPts As Integer, bollIdx As Integer = -1

        ' As in the mouse handler, the last candle in the list is never used.
        For i = 0 To priceHistory(idx).candles.Count - 2
            Dim cand As Candle = CType(priceHistory(idx).candles(i), Candle)

            'Now Get X as Integer for Right and Left
            Dim xR As Decimal = Math.Round(clipRectangle.Left +
                        (DateDiff(DateInterval.Second, firstRecordedTime, cand.closeTime) _
                            * xFactor) + 50, 0) - 1
            ' Adds a 50 pixel left margin and pulls each edge in by one pixel. With Left 0,
            ' xFactor 0.5 and a candle from 100s to 160s, xL = 101 and xR = 129, so pathPts = 28
            ' and the point sits at x = 115.
            Dim xL As Decimal = Math.Round(clipRectangle.Left +
                        (DateDiff(DateInterval.Second, firstRecordedTime, cand.openTime) _
                            * xFactor) + 50, 0) + 1

            ' Clamps to the plot area, so a candle fully outside it gets pathPts <= 0 and is
            ' skipped.
            If xR > clipRectangle.Right - rightBorder Then xR = clipRectangle.Right - rightBorder
            If xL < clipRectangle.Left + 50 Then xL = clipRectangle.Left + 50
            pathPts = CInt(xR - xL)

            If pathPts > 0 AndAlso cand.movingAverage <> 0 Then
                bollIdx += 1

                ' Preserve on these fields leaves each array exactly bollIdx + 1 long after this
                ' pass.
                ReDim Preserve bollMiddle1(bollIdx), bollLower1(bollIdx), bollUpper1(bollIdx), bollPolygon(bollIdx)
                bollMiddle1(bollIdx) = New PointF(CSng(xL + CInt(pathPts / 2)),
                        CSng(clipRectangle.Bottom - (cand.movingAverage - minPrice) * yFactor - (20 + indHeight)))
                bollLower1(bollIdx) = New PointF(CSng(xL + CInt(pathPts / 2)),
                        CSng(clipRectangle.Bottom - (cand.bollLower - minPrice) * yFactor - (20 + indHeight)))
                bollUpper1(bollIdx) = New PointF(CSng(xL + CInt(pathPts / 2)),
                        CSng(clipRectangle.Bottom - (cand.bollUpper - minPrice) * yFactor - (20 + indHeight)))

                'Because we cant do skip lineing with the bollUpper line we
                'have to draft it but in such a way that theres part we dont want to show.
                'However, we do want to only fill between the lines so the simplist is to
                'draft the upper part out to provide the Filling information
                bollPolygon(bollIdx) = New PointF(CSng(xL + CInt(pathPts / 2)),
                        CSng(clipRectangle.Bottom - (cand.bollUpper - minPrice) * yFactor - (20 + indHeight)))
            End If
        Next

        ' DrawLines needs at least two points.
        If bollIdx >= 1 Then
            Dim idx1 As Integer = bollPolygon.Length
            'We have enough points to draw the bands onto the screen

            'Do the fill
            ReDim Preserve bollPolygon(idx1 * 2 - 1)
            For i = bollLower1.Length - 1 To 0 Step -1
                bollPolygon(idx1) = bollLower1(i)
                idx1 += 1
            Next

            ' Alpha 100 of 255 keeps the candles visible under the fill.
            If Not My.Settings.bollingerNoFill Then
                Using fillBrush As New SolidBrush(Color.FromArgb(100, My.Settings.bollingerFillColour.R,
                                                My.Settings.bollingerFillColour.G,
                                                My.Settings.bollingerFillColour.B))
                    g.FillPolygon(fillBrush, bollPolygon)
                End Using
            End If
            Dim p As New Pen(My.Settings.chartBollingerBandsColour)
            p.DashStyle = DashStyle.Dash
            g.DrawLines(p, bollMiddle1)
            p.Dispose()

            'Now draw the upper/lower lines of the bands
            Using outerPen As New Pen(My.Settings.bollingerOuterColour)
                g.DrawLines(outerPen, bollLower1)
                g.DrawLines(outerPen, bollUpper1)
            End Using
        End If
    End Sub

End Class
