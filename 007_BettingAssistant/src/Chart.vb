' A chart user control that turns stored market history into screen geometry for drawing.
' getBetfairVolumeChartPlotPoints walks betfairVolumeChartPoints from newest to oldest, right to
' left across the plot. It fills pricePoints with a price line and volumeRects with volume bars,
' thinning dense lines through RamerDouglasPeucker. getVolumePlotPoints walks one priceHistory
' series backwards in timeStep strides, building pricePoints and the matching baseline points in
' pricePoints1. Both rely on minPrice, minVolume, leftBorder, offset and timeStep being set
' beforehand, and both overwrite pricePoints.
Imports System.Data.SqlClient
Imports System.Drawing.Drawing2D

Partial Public Class Chart
    Inherits UserControl
    Private priceHistory() As ChartArrayList
    Dim leftBorder As Integer
    Dim minPrice As Decimal
    Dim minVolume As Decimal
    Dim pricePoints() As PointF
    Dim points As Integer
    Dim pricePoints1() As PointF
    Dim volumeRects As List(Of RectangleF)
    Dim timeStep As Integer
    ''' <summary>
    ''' Number of newest entries skipped before plotting starts; idx selects the series in
    ''' priceHistory.
    ''' </summary>
    Public offset As Integer
    Public idx As Integer

    ''' <summary>
    ''' Holds the newest value actually plotted, taken from the first slot filled.
    ''' </summary>
    Private lastPriceDisplayed As Decimal
    ''' <summary>
    ''' Each Hashtable is read through its "value" and "volume" keys.
    ''' </summary>
    Dim betfairVolumeChartPoints As List(Of Hashtable)

    Private Sub getBetfairVolumeChartPlotPoints(
        ByVal clipRectangle As Rectangle,
        ByVal xFactor As Double,
        ByVal yFactor As Double,
        ByVal yFactorV As Double,
        ByVal priceCount As Integer,
        ByVal indHeight As Integer)

        Dim idx As Integer
        Dim x As Double
        Dim x2 As Double
        Dim X3 As Double
        Dim y As Double
        Dim y2 As Double
        Dim value As Double
        Dim volume As Double
        Dim first As Boolean = True
        Dim ptsList As New List(Of PointF)

        ' The first entry is read before any bounds check, so the list must hold more than offset
        ' entries.
        idx = betfairVolumeChartPoints.Count - 1 - offset
        Dim last As Boolean = False
        Dim j As Integer = priceCount - 1
        volumeRects.Clear()

        Do
            Dim hash As Hashtable = betfairVolumeChartPoints(idx)
            value = hash("value")
            volume = hash("volume")

            If j >= 0 Then
                ' Slots fill from priceCount-1 down to 0, so the newest entry is rightmost. With
                ' Left=0, xFactor=10, leftBorder=30 and j=4, X3=75 and the price point sits at the
                ' slot centre, x=80.
                X3 = clipRectangle.Left + j * xFactor + leftBorder + 5
                x = X3 + xFactor / 2
                j -= 1

                ' Screen y grows downward, so larger values plot higher; 20+indHeight pixels stay
                ' free at the bottom.
                y = clipRectangle.Bottom - (value - minPrice) * yFactor - (20 + indHeight)
                y2 = clipRectangle.Bottom - (volume - minVolume) * yFactorV - (20 + indHeight)

                Dim w As Double
                ' Bars take 80% of the slot, at least 1 pixel. With xFactor=10, w=8 and the inner
                ' offset of 1 centres the bar (1+8+1).
                If xFactor < 1.0 Then
                    w = 1
                Else
                    w = xFactor - xFactor / 5
                End If

                If w < 1 Then
                    w = 1
                End If

                Dim offset As Double = xFactor / 10
                ' Height reaches from the bar top down to the same bottom margin used for the
                ' price line.
                Dim height As Double = clipRectangle.Bottom - y2 - (20 + indHeight)
                ptsList.Add(New PointF(x, y))
                volumeRects.Add(New RectangleF(X3 + offset, y2, w, height))

                If first Then
                    lastPriceDisplayed = value
                End If

                first = False
            Else
                last = True
            End If

            idx -= 1
            ' The walk stops when either the slots or the data run out.
            If idx < 0 Then last = True

        Loop Until last

        ' Slots narrower than a pixel pack many points per pixel, so the line is thinned with a
        ' 2-pixel tolerance; otherwise every point is kept.
        If xFactor < 1.0 Then
            Dim rp = RamerDouglasPeucker(ptsList, 2.0)
            ReDim pricePoints(0 To rp.Count - 1)
            rp.CopyTo(pricePoints)
        Else

            ReDim pricePoints(0 To ptsList.Count - 1)
            ptsList.CopyTo(pricePoints)

        End If
    End Sub

    ''' <summary>
    ''' Keeps both endpoints, finds the interior point farthest from the line joining them, and
    ''' splits there if it is beyond epsilon; otherwise the whole run collapses to its two
    ''' endpoints.
    ''' </summary>
    Private Function RamerDouglasPeucker(ByVal points As List(Of PointF), ByVal epsilon As Double) As List(Of PointF)

        If points.Count < 3 Then
            Return New List(Of PointF)(points)
        End If

        Dim dmax As Double = 0.0
        Dim index As Integer = 0

        Dim firstPoint = points(0)
        Dim lastPoint = points(points.Count - 1)

        For i = 1 To points.Count - 2
            Dim d = PerpendicularDistance(points(i), firstPoint, lastPoint)
            If d > dmax Then
                index = i
                dmax = d
            End If
        Next

        If dmax > epsilon Then

            Dim recResults1 = RamerDouglasPeucker(points.GetRange(0, index + 1), epsilon)
            Dim recResults2 = RamerDouglasPeucker(points.GetRange(index, points.Count - index), epsilon)

            ' The split point ends the first half and starts the second, so one copy is dropped.
            recResults1.RemoveAt(recResults1.Count - 1)
            recResults1.AddRange(recResults2)

            Return recResults1

        Else

            Return New List(Of PointF) From {firstPoint, lastPoint}

        End If

    End Function

    ''' <summary>
    ''' Subtracts the projection onto the unit direction, leaving the perpendicular part. If both
    ''' ends coincide, mag is 0 and this returns the distance to lineStart.
    ''' </summary>
    Private Function PerpendicularDistance(ByVal pt As PointF, ByVal lineStart As PointF, ByVal lineEnd As PointF) As Double
        Dim dx As Double = lineEnd.X - lineStart.X
        Dim dy As Double = lineEnd.Y - lineStart.Y
        Dim mag As Double = Math.Sqrt(dx * dx + dy * dy)
        If mag > 0.0 Then
            dx /= mag
            dy /= mag
        End If
        Dim pvx As Double = pt.X - lineStart.X
        Dim pvy As Double = pt.Y - lineStart.Y
        Dim pvdot As Double = dx * pvx + dy * pvy
        Dim dsx = pvdot * dx
        Dim dsy = pvdot * dy
        Dim ax As Double = pvx - dsx
        Dim ay As Double = pvy - dsy
        Return Math.Sqrt(ax * ax + ay * ay)
    End Function

    Private Sub getVolumePlotPoints(
        ByVal clipRectangle As Rectangle,
        ByVal xFactor As Decimal,
        ByVal yFactor As Decimal,
        ByVal firstRecordedTime As Date,
        ByVal volumeCount As Integer)

        Dim idx As Integer
        Dim x As Decimal
        Dim y As Decimal
        Dim firstTime As Boolean = True
        ' Holds the last filled array index, not a count.
        points = 0

        idx = priceHistory(Me.idx).Count - 1 - offset
        Dim last As Boolean = False

        Do

            ' An entry older than firstRecordedTime ends the walk.
            If firstRecordedTime <= priceHistory(Me.idx).Item(idx).recordedTime Then
                x = Math.Round(clipRectangle.Left + DateDiff(DateInterval.Second, firstRecordedTime, CDate(priceHistory(Me.idx).Item(idx).recordedTime)) * xFactor + leftBorder + 5, 0)

                Dim change As Decimal
                ' Volume is matched amount gained over timeStep entries: with timeStep=5 and
                ' idx=12 it is matched(12) minus matched(7); too-early entries give 0.
                If idx - timeStep >= 0 Then
                    change = priceHistory(Me.idx).Item(idx).matchedAmount - priceHistory(Me.idx).Item(idx - timeStep).matchedAmount
                Else
                    change = 0
                End If
                y = clipRectangle.Bottom - (change - minVolume) * yFactor - 10

                If Not firstTime Then
                    points += 1
                    ReDim Preserve pricePoints(0 To points)
                    ReDim Preserve pricePoints1(0 To points)
                    pricePoints(points) = New PointF(x, y)

                    y = Int(clipRectangle.Bottom - topBorder)
                    pricePoints1(points) = New PointF(x, y)

                Else

                    ' Index 0 is written without resizing, so both arrays must already hold an
                    ' element.
                    pricePoints(0) = New PointF(x, y)
                    y = Int(clipRectangle.Bottom - topBorder)
                    pricePoints1(0) = New PointF(x, y)

                    ' Aligns later samples to multiples of timeStep, which must be nonzero: idx 13
                    ' becomes 10, then 5 after the stride.
                    While idx Mod timeStep <> 0
                        idx -= 1
                    End While

                End If
                firstTime = False
            Else
                last = True
            End If

            idx -= timeStep
            If idx < 0 Then last = True

        Loop Until last
    End Sub


End Class
