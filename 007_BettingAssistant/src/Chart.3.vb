' Renders the axes and the MACD indicator band of a chart control onto a supplied Graphics
' surface. drawAxis lays out several parts: the price ticks, or fixed price steps plus a
' right-hand volume scale when a volume scale factor is given; the band's value scale; time ticks
' walking back from a given time; and coloured tags marking the latest price and the latest MACD
' signal value. drawMACDChart plots the MACD line, the signal line and a histogram bar for each
' candle inside the same band, and stores the last signal value that drawAxis tags. Both use one
' vertical layout: the band fills indHeight pixels above a 20-pixel time strip, and the price area
' sits above the band. Both swallow any exception, leaving in place whatever was already drawn.
Partial Public Class Chart
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Pixel margin above the plot area; also reused as the x offset of left-hand labels and the y
    ''' position of time labels.
    ''' </summary>
    Private Const topBorder As Integer = 10
    ''' <summary>
    ''' Pixel gap between the control's bottom edge and the time axis line.
    ''' </summary>
    Private Const bottomBorder As Integer = 15
    ''' <summary>
    ''' Top of the price range; with minPrice it sets where price labelling stops and where the
    ''' closing max-price label goes.
    ''' </summary>
    Private maxPrice As Decimal
    ''' <summary>
    ''' Top of the volume range; picks the volume tick step and where volume labelling stops.
    ''' </summary>
    Private maxVolume As Decimal
    ''' <summary>
    ''' Upper bound of the indicator band. lowEmaDiff is its lower bound stored as a magnitude, so
    ''' the band runs from -lowEmaDiff to hiEmaDiff and spans hiEmaDiff + lowEmaDiff in value units.
    ''' </summary>
    Private hiEmaDiff As Decimal
    Private lowEmaDiff As Decimal
    ''' <summary>
    ''' Last prices and show flags per overview entry; in graph type 5, drawAxis draws one price tag
    ''' for each shown entry.
    ''' </summary>
    Private overViewPricePoints() As overViewPricePointsStruc
    ''' <summary>
    ''' Point buffers reused across calls to drawMACDChart; ReDim Preserve resizes them to the
    ''' number of points plotted in each call.
    ''' </summary>
    Private pricePointsMACD() As PointF
    Private pricePointsMACDAvg() As PointF
    Private horizGridLines As Boolean
    Private vertGridLines As Boolean
    ''' <summary>
    ''' Signal value of the last candle plotted by drawMACDChart, read by drawAxis for the indicator
    ''' tag.
    ''' </summary>
    Private lastMacdDisplayed As Decimal
    Private bfVolumeBrush As SolidBrush
    ''' <summary>
    ''' yFactor is pixels per price unit and every price y is bottom - (value - minPrice) * yFactor
    ''' - (20 + indHeight). A non-zero yFactorV (pixels per volume unit) switches prices to fixed
    ''' steps labelled on the left only and adds a volume scale on the right. Time ticks start at
    ''' tme and step back timeInc seconds.
    ''' </summary>
    Private Sub drawAxis(ByVal g As Graphics, ByVal clipRectangle As Rectangle, ByVal xFactor As Decimal, ByVal yFactor As Decimal, ByVal firstRecordedTime As DateTime, ByVal timeInc As Integer, ByVal tme As DateTime, ByVal priceDiff As Decimal, indHeight As Integer, Optional ByVal axisColor As Color = Nothing, Optional ByVal leftAxisColor As Color = Nothing, Optional ByVal yFactorV As Decimal = 0, Optional ByVal volDiff As Decimal = 0)
        Dim x As Decimal
        Dim incAmt As Decimal
        Dim y As Decimal
        Dim plusTimeX As Decimal
        Dim displayFormat As String
        Try
            Dim f As Rectangle
            Dim lastY As Decimal
            Dim stringFormat As New StringFormat
            stringFormat.LineAlignment = StringAlignment.Center
            ' Baseline first, then a left axis 45 px in and a right axis at the right border.
            g.DrawLine(New Pen(axisColor), clipRectangle.Left + leftBorder, clipRectangle.Bottom - bottomBorder, clipRectangle.Right - rightBorder, clipRectangle.Bottom - bottomBorder)
            g.DrawLine(New Pen(axisColor), clipRectangle.Left + 45, clipRectangle.Bottom - bottomBorder, clipRectangle.Left + 45, clipRectangle.Top + topBorder)
            g.DrawLine(New Pen(axisColor), clipRectangle.Right - rightBorder, clipRectangle.Bottom - bottomBorder, clipRectangle.Right - rightBorder, clipRectangle.Top + topBorder)

            x = minPrice
            ' Aim for about ten steps over the range, or one step per 0.01 when narrower. E.g.
            ' priceDiff 0.50 gives divisor 10 and step 0.05; priceDiff 0.05 gives divisor 5 and
            ' step 0.01. A zero priceDiff makes the divisor zero, so the division below throws and
            ' the empty catch ends the method after the axis lines.
            If priceDiff >= 0.1D Then
                incAmt = 10
            Else
                incAmt = priceDiff / 0.01D
            End If
            Dim priceDrawn As Boolean
            Dim gridColourString As Color = ControlPaint.LightLight(axisColor)
            Dim faintGridPen As New Pen(gridColourString)
            displayFormat = "0.00"
            Dim startPrice As Decimal
            faintGridPen.DashStyle = Drawing2D.DashStyle.DashDot

            incAmt = priceDiff / incAmt
            ' Truncate the step to two decimals, then floor it at 0.01 so the loop always
            ' advances.
            incAmt = Int(incAmt * 100) / 100
            If incAmt < 0.01D Then incAmt = 0.01D

            Dim breakFlag As Boolean = False

            ' Pixel y of maxPrice; the tick loop stops once a tick would lie above it.
            Dim maxY As Decimal = clipRectangle.Bottom - ((maxPrice - minPrice) * yFactor) - (20 + indHeight)
            ' In volume mode the step and second tick come from a table keyed on maxPrice, so
            ' labels run minPrice, then startPrice, startPrice + incAmt and so on. E.g. maxPrice
            ' 30 gives minPrice, 5, 10, 15.
            If yFactorV <> 0 Then
                Select Case maxPrice
                    Case Is < 2
                        incAmt = 0.1D
                        startPrice = 1.1D
                    Case Is < 6
                        incAmt = 0.5D
                        startPrice = 1.5D
                    Case Is < 10
                        incAmt = 1
                        startPrice = 2
                    Case Is < 20
                        incAmt = 2
                        startPrice = 2
                    Case Is < 50
                        incAmt = 5
                        startPrice = 5
                    Case Is < 100
                        incAmt = 10
                        startPrice = 10
                    Case Is < 250
                        incAmt = 25
                        startPrice = 25
                    Case Is < 500
                        incAmt = 50
                        startPrice = 50
                    Case Is < 1000
                        incAmt = 100
                        startPrice = 100
                    Case Else
                        incAmt = 100
                        startPrice = 100
                End Select
            End If

            Dim doneMiddle As Boolean

            If yFactor > 0 Then
                priceDrawn = False
                doneMiddle = False
                Do
                    y = clipRectangle.Bottom - ((x - minPrice) * yFactor) - (20 + indHeight)
                    If y < maxY Then
                        breakFlag = True
                    End If
                    ' A tick is labelled only if it lies at least 10 px above the previous label;
                    ' lastY = 0 means nothing has been labelled yet.
                    If (lastY - y >= 10 Or lastY = 0) And Not breakFlag Then
                        ' Only an exact hit on maxY counts as the top price being labelled.
                        If y = maxY Then
                            priceDrawn = True
                        End If
                        If horizGridLines Or yFactorV <> 0 Then
                            g.DrawLine(faintGridPen, clipRectangle.Left + leftBorder - 5, y, clipRectangle.Right - (rightBorder - 5), y)
                        End If

                        If yFactorV <> 0 Then
                            If x < 10 Then
                                displayFormat = "0.00"
                            Else
                                displayFormat = "0"
                            End If
                            g.DrawString(Format(x, displayFormat), New Font("Arial", 7), New SolidBrush(leftAxisColor), clipRectangle.Left + topBorder, y - 8)
                        Else
                            g.DrawString(Format(Math.Round(x, 2, MidpointRounding.AwayFromZero), "0.00"), New Font("Arial", 7), New SolidBrush(axisColor), clipRectangle.Left + topBorder, y - 8)
                            g.DrawString(Format(Math.Round(x, 2, MidpointRounding.AwayFromZero), "0.00"), New Font("Arial", 7), New SolidBrush(axisColor), clipRectangle.Right - (rightBorder - 5), y - 8)
                        End If
                        lastY = y
                    End If
                    x = x + incAmt
                    ' After the first tick, volume mode jumps from minPrice to the table's
                    ' startPrice.
                    If Not doneMiddle And yFactorV <> 0 Then
                        doneMiddle = True
                        x = startPrice
                    End If
                Loop Until breakFlag
                ' If the top price was not hit exactly and the last label is more than 10 px below
                ' it, maxPrice is labelled at maxY.
                If priceDrawn = False And (lastY - maxY) > 10 Then
                    If yFactorV <> 0 Then
                        If maxPrice < 10 Then
                            displayFormat = "0.00"
                        Else
                            displayFormat = "0"
                        End If
                        g.DrawString(Format(maxPrice, displayFormat), New Font("Arial", 7), New SolidBrush(leftAxisColor), clipRectangle.Left + topBorder, maxY - 8)
                    Else
                        g.DrawString(Format(Math.Round(maxPrice, 2, MidpointRounding.AwayFromZero), "0.00"), New Font("Arial", 7), New SolidBrush(axisColor), clipRectangle.Left + topBorder, maxY - 8)
                        g.DrawString(Format(Math.Round(maxPrice, 2, MidpointRounding.AwayFromZero), "0.00"), New Font("Arial", 7), New SolidBrush(axisColor), clipRectangle.Right - (rightBorder - 5), maxY - 8)
                    End If
                End If

                Dim lastY1 As Decimal
                Dim idx As Integer
                ' Latest-price tag: a pentagon pointing at the right axis with the price in white,
                ' centred vertically in a 16 px box. Graph type 5 draws one tag per shown overview
                ' entry in that entry's colour; otherwise volume mode draws no tag.
                If graphType <> 5 Then
                    If yFactorV = 0 Then
                        lastY1 = clipRectangle.Bottom - ((lastPriceDisplayed - minPrice) * yFactor) - (20 + indHeight)
                        g.FillPolygon(New SolidBrush(My.Settings.lastPriceMatchedColour), New Point() {New Point(clipRectangle.Right - rightBorder, lastY1), New Point(clipRectangle.Right - (rightBorder - 5), lastY1 - 7), New Point(clipRectangle.Right - 2, lastY1 - 7), New Point(clipRectangle.Right - 2, lastY1 + 7), New Point(clipRectangle.Right - (rightBorder - 5), lastY1 + 7)})
                        f = New Rectangle(clipRectangle.Right - (rightBorder - 5), lastY1 - 7, clipRectangle.Right - (clipRectangle.Right - (rightBorder - 5)), 16)
                        g.DrawString(Format(Math.Round(lastPriceDisplayed, 2, MidpointRounding.AwayFromZero), "0.00"), New Font("Arial", 7), Brushes.White, f, stringFormat)
                    End If
                Else
                    For idx = 0 To overViewPricePoints.Length - 1
                        If overViewPricePoints(idx).show Then
                            lastY1 = clipRectangle.Bottom - ((overViewPricePoints(idx).lastPriceDisplayed - minPrice) * yFactor) - (20 + indHeight)
                            g.FillPolygon(New SolidBrush(getOverviewSelecColour(idx)), New Point() {New Point(clipRectangle.Right - rightBorder, lastY1), New Point(clipRectangle.Right - (rightBorder - 5), lastY1 - 7), New Point(clipRectangle.Right - 202, lastY1 - 7), New Point(clipRectangle.Right - 202, lastY1 + 7), New Point(clipRectangle.Right - (rightBorder - 5), lastY1 + 7)})
                            f = New Rectangle(clipRectangle.Right - (rightBorder - 5), lastY1 - 7, clipRectangle.Right - (clipRectangle.Right - (rightBorder - 5)), 16)
                            g.DrawString(Format(Math.Round(overViewPricePoints(idx).lastPriceDisplayed, 2, MidpointRounding.AwayFromZero), "0.00"), New Font("Arial", 7), Brushes.White, f, stringFormat)
                        End If
                    Next
                End If
            End If

            ' Indicator band value scale, mapping -lowEmaDiff to bottom - 20 and hiEmaDiff to
            ' bottom - indHeight.
            If indHeight <> 0 Then
                Dim lastY2 As Decimal
                Dim yStartVal As Decimal

                priceDiff = hiEmaDiff - (0 - lowEmaDiff)
                x = -lowEmaDiff

                ' Same step rule as prices at four-decimal precision: five steps when the range is
                ' at least 0.0001. E.g. range 0.0030 gives step 0.0006. A zero range divides by
                ' zero and ends the method through the catch.
                If priceDiff >= 0.0001D Then
                    incAmt = 5
                Else
                    incAmt = priceDiff / 0.0001D
                End If

                incAmt = priceDiff / incAmt
                incAmt = Int(incAmt * 10000) / 10000
                If incAmt < 0.0001D Then incAmt = 0.0001D

                breakFlag = False
                lastY2 = 0
                ' Pixels per indicator unit; when this is not positive, the band scale, tag and
                ' lines are skipped.
                yStartVal = (indHeight - 20) / priceDiff
                If yStartVal > 0 Then
                    maxY = clipRectangle.Bottom - ((hiEmaDiff - (-lowEmaDiff)) * yStartVal) - 20

                    Do
                        y = clipRectangle.Bottom - ((x - (-lowEmaDiff)) * yStartVal) - 20

                        If y < maxY Then
                            breakFlag = True
                        End If
                        ' Indicator labels need 20 px spacing and are drawn on both sides with
                        ' four decimals.
                        If (lastY2 - y >= 20 Or lastY2 = 0) And Not breakFlag Then

                            If horizGridLines Then
                                g.DrawLine(faintGridPen, clipRectangle.Left + leftBorder - 5, y, clipRectangle.Right - (rightBorder - 5), y)
                            End If
                            g.DrawString(Format(Math.Round(x, 4, MidpointRounding.AwayFromZero), "0.0000"), New Font("Arial", 6.5), New SolidBrush(My.Settings.chartAxisColour), clipRectangle.Left + topBorder, y - 8)
                            g.DrawString(Format(Math.Round(x, 4, MidpointRounding.AwayFromZero), "0.0000"), New Font("Arial", 6.5), New SolidBrush(My.Settings.chartAxisColour), clipRectangle.Right - (rightBorder - 5), y - 8)
                            lastY2 = y
                        End If
                        x = x + incAmt
                    Loop Until breakFlag
                    ' Tag for the last signal value plotted by drawMACDChart, in the signal-line
                    ' colour.
                    lastY2 = clipRectangle.Bottom - ((lastMacdDisplayed - (-lowEmaDiff)) * yStartVal) - 20
                    g.FillPolygon(New SolidBrush(My.Settings.macdAverageColour), {New Point(clipRectangle.Right - rightBorder, lastY2), New Point(clipRectangle.Right - (rightBorder - 5), lastY2 - 7), New Point(clipRectangle.Right - 2, lastY2 - 7), New Point(clipRectangle.Right - 2, lastY2 + 7), New Point(clipRectangle.Right - (rightBorder - 5), lastY2 + 7)})
                    f = New Rectangle(clipRectangle.Right - (rightBorder - 5), lastY2 - 7, clipRectangle.Right - (clipRectangle.Right - (rightBorder - 5)), 16)
                    g.DrawString(Format(Math.Round(lastMacdDisplayed, 4, MidpointRounding.AwayFromZero), "0.0000"), New Font("Arial", 6.5), Brushes.White, f, stringFormat)
                    ' Full-width separator 10 px above the band's top, at the MACD title's height,
                    ' followed by the zero line across the plot width.
                    lastY2 = clipRectangle.Bottom - (indHeight - topBorder) - 20
                    g.DrawLine(New Pen(My.Settings.chartAxisColour), clipRectangle.Left, lastY2, clipRectangle.Right, lastY2)
                    lastY2 = clipRectangle.Bottom - ((0 - (-lowEmaDiff)) * yStartVal) - 20
                    g.DrawLine(New Pen(My.Settings.chartAxisColour), clipRectangle.Left + leftBorder, lastY2, clipRectangle.Right - rightBorder, lastY2)
                End If
            End If

            ' Year 1 is DateTime's default, so an unset start time skips the time axis.
            If firstRecordedTime.Year <> 1 Then
                breakFlag = False
                Dim lastX As Decimal
                ' Walks back from tme, placing each time at left + 50 + seconds since
                ' firstRecordedTime times xFactor. It stops once tme precedes firstRecordedTime or
                ' x falls left of left + leftBorder + 5. Since x decreases, a label needs to be at
                ' least 40 px left of the previous one.
                Do
                    plusTimeX = DateDiff(DateInterval.Second, firstRecordedTime, tme)
                    x = clipRectangle.Left + (plusTimeX * xFactor) + 50
                    If plusTimeX >= 0 Then
                        If x >= clipRectangle.Left + (leftBorder + 5) Then
                            If lastX - x >= 40 Or lastX = 0 Then
                                If vertGridLines Then
                                    g.DrawLine(faintGridPen, x, clipRectangle.Bottom - bottomBorder, x, clipRectangle.Top + topBorder)
                                End If
                                ' A 3 px tick below the baseline, with the time label starting 20
                                ' px to its left.
                                g.DrawLine(New Pen(My.Settings.chartAxisColour), x, clipRectangle.Bottom - bottomBorder, x, clipRectangle.Bottom - 12)
                                g.DrawString(Format(tme, "HH:mm:ss"), New Font("Arial", 7), New SolidBrush(My.Settings.chartAxisColour), x - 20, clipRectangle.Bottom - topBorder)
                                lastX = x
                            End If
                            ' tme is a ByVal copy, so stepping it back leaves the caller's value
                            ' unchanged.
                            tme = DateAdd(DateInterval.Second, -timeInc, tme)
                        Else
                            breakFlag = True
                        End If
                    Else
                        breakFlag = True
                    End If
                Loop Until breakFlag
            End If

            'volume section of axis---------------------------
            If yFactorV <> 0 Then
                ' Volume scale on the right, starting at minVolume on the same base line as
                ' prices. The Select always replaces the maxVolume / 10 step with a rounded step
                ' by bracket; e.g. maxVolume 3500 gives 500.
                x = minVolume
                incAmt = maxVolume / 10
                Select Case maxVolume
                    Case Is < 1 : incAmt = 0.1D
                    Case Is < 10 : incAmt = 1
                    Case Is < 50 : incAmt = 5
                    Case Is < 100 : incAmt = 10
                    Case Is < 250 : incAmt = 25
                    Case Is < 500 : incAmt = 50
                    Case Is < 1000 : incAmt = 100
                    Case Is < 2000 : incAmt = 200
                    Case Is < 5000 : incAmt = 500
                    Case Is < 10000 : incAmt = 1000
                    Case Is < 20000 : incAmt = 2000
                    Case Is < 30000 : incAmt = 3000
                    Case Is < 40000 : incAmt = 4000
                    Case Is < 50000 : incAmt = 5000
                    Case Is < 60000 : incAmt = 6000
                    Case Is < 70000 : incAmt = 7000
                    Case Is < 80000 : incAmt = 8000
                    Case Is < 90000 : incAmt = 9000
                    Case Is < 100000 : incAmt = 10000
                    Case Is < 1000000 : incAmt = 100000
                    Case Is < 10000000 : incAmt = 1000000
                    Case Is < 100000000 : incAmt = 10000000
                    Case Is < 1000000000 : incAmt = 100000000
                    Case Else : incAmt = 1000000000
                End Select
                lastY = 0
                breakFlag = False
                maxY = clipRectangle.Bottom - ((maxVolume - minVolume) * yFactorV) - (20 + indHeight)
                Do
                    y = clipRectangle.Bottom - ((x - minVolume) * yFactorV) - (20 + indHeight)
                    If y < maxY Then
                        breakFlag = True
                    End If
                    ' Volume labels need 20 px spacing and are written with CStr in the volume
                    ' brush.
                    If (lastY - y >= 20 Or lastY = 0) And Not breakFlag Then
                        g.DrawString(CStr(x), New Font("Arial", 7), bfVolumeBrush, clipRectangle.Right - (rightBorder - 5), y - 8)
                        lastY = y
                    End If
                    x = x + incAmt
                Loop Until breakFlag
            End If
            'end of volume section of axis--------------------
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Plots one MACD point, signal point and histogram bar per candle, using drawAxis's band
    ''' mapping: bottom - (value + lowEmaDiff) * (indHeight - 20) / (hiEmaDiff + lowEmaDiff) - 20. A
    ''' zero range makes that division throw, so nothing is drawn, not even the title.
    ''' </summary>
    Private Sub drawMACDChart(ByVal g As Graphics, ByVal clipRectangle As Rectangle, ByVal firstRecordedTime As DateTime, ByVal xFactor As Decimal, indHeight As Integer)
        Try
            Dim i As Integer
            ' Index of the last stored point; -1 means none yet.
            Dim xPts As Integer = -1
            Dim priceHistoryCandle As Candle
            Dim RectWidth As Integer
            Dim endNumber As Decimal
            Dim startNumber As Decimal
            Dim emaRange As Decimal = hiEmaDiff - (0 - lowEmaDiff)
            Dim yFactor As Decimal = (indHeight - 20) / emaRange

            Dim end2 As Decimal
            Dim EMADiff As Decimal
            ' Every candle except the last one in the priceHistory entry at idx is considered.
            For i = 0 To priceHistory(idx).candles.Count - 2
                priceHistoryCandle = priceHistory(idx).candles(i)

                ' Candle span in pixels, inset 1 px at each end and clamped to the plot. E.g. with
                ' xFactor 0.5, a candle from 60 s to 120 s after firstRecordedTime gives start
                ' left + 81 and end left + 109, so its centre is left + 95.
                endNumber = Math.Round(clipRectangle.Left + ((DateDiff(DateInterval.Second, firstRecordedTime, priceHistoryCandle.closeTime) * xFactor) + 50), 0) - 1
                startNumber = Math.Round(clipRectangle.Left + ((DateDiff(DateInterval.Second, firstRecordedTime, priceHistoryCandle.openTime) * xFactor) + 50), 0) + 1
                If endNumber > clipRectangle.Right - rightBorder Then
                    endNumber = clipRectangle.Right - rightBorder
                End If
                If startNumber < clipRectangle.Left + 50 Then
                    startNumber = clipRectangle.Left + 50
                End If
                RectWidth = endNumber - startNumber
                ' Candles with no width left after clamping, or with a zero signal value, add no
                ' point.
                If RectWidth > 0 Then
                    If priceHistoryCandle.macdEMA = 0 Then Continue For
                    xPts = xPts + 1
                    ' Both buffers grow together, so they always hold xPts + 1 aligned points.
                    ReDim Preserve pricePointsMACD(xPts), pricePointsMACDAvg(xPts)
                    ' The MACD value is fast EMA minus slow EMA and the signal value is macdEMA;
                    ' both are placed at the candle's centre.
                    pricePointsMACD(xPts) = New PointF(startNumber + CInt(RectWidth / 2), clipRectangle.Bottom - (((priceHistoryCandle.macdEMAFast - priceHistoryCandle.macdEMASlow) - (0 - lowEmaDiff)) * yFactor) - 20)
                    pricePointsMACDAvg(xPts) = New PointF(startNumber + CInt(RectWidth / 2), clipRectangle.Bottom - ((priceHistoryCandle.macdEMA - (0 - lowEmaDiff)) * yFactor) - 20)
                    ' The histogram value is MACD minus signal, drawn as a 2 px bar from the zero
                    ' line to that value.
                    EMADiff = priceHistoryCandle.macdEMAFast - priceHistoryCandle.macdEMASlow - priceHistoryCandle.macdEMA

                    end2 = clipRectangle.Bottom - ((EMADiff - (-lowEmaDiff)) * yFactor) - 20
                    g.DrawLine(New Pen(My.Settings.macdDiffColour, 2), startNumber + CInt(RectWidth / 2), end2, startNumber + CInt(RectWidth / 2), clipRectangle.Bottom - ((0 - (-lowEmaDiff)) * yFactor) - 20)

                    ' Overwritten for each plotted candle, so it ends as the rightmost plotted
                    ' candle's signal value, which drawAxis tags.
                    lastMacdDisplayed = priceHistoryCandle.macdEMA
                End If

            Next

            ' DrawLines needs at least two points, hence xPts >= 1.
            If xPts >= 1 Then
                g.DrawLines(New Pen(My.Settings.macdColour), pricePointsMACD)
                g.DrawLines(New Pen(My.Settings.macdAverageColour), pricePointsMACDAvg)
            End If

            ' Title built from the settings' fast, slow and smooth periods, drawn at the band
            ' separator's height.
            g.DrawString("MACD(" & My.Settings.macdFast.ToString & "," & My.Settings.macdSlow.ToString & "," & My.Settings.macdSmooth.ToString & ")", New Font("Courier", 7), New SolidBrush(My.Settings.chartAxisColour), clipRectangle.X + 47, clipRectangle.Bottom - (indHeight - topBorder) - 20)
        Catch ex As Exception
        End Try
    End Sub

End Class
