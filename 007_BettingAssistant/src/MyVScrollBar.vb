' Implements a vertical scroll bar drawn entirely in OnPaint, with an arrow box at each end, a
' track between them and a rounded thumb sized and placed from Minimum, Maximum, LargeChange and
' Value. OnMouseDown and OnMouseMove repeat the same geometry to hit-test arrows, track and thumb,
' so a layout change must be made in all three. Every change of position goes through the Value
' setter, which clamps it and raises the events. Arrow presses share the arrowPressed string with
' painting and with the repeat timer, which starts on mouse down and stops on mouse up or leave.
Imports System.Drawing.Drawing2D
Public Class MyVScrollBar
    Inherits UserControl
    Private _minimum As Integer = 0
    Private _maximum As Integer = 100
    Private _smallChange As Integer = 1
    Private _largeChange As Integer = 10
    Private _value As Integer = 0
    ''' <summary>
    ''' dragging is set by a left press on the thumb and cleared on left button up; dragOffset is
    ''' how far below the thumb top the press landed, so the thumb does not jump under the pointer.
    ''' </summary>
    Private dragging As Boolean = False
    Private dragOffset As Integer = 0
    Private arrowRepeatTimer As Timer
    ''' <summary>
    ''' Holds "", "Decrement" or "Increment"; it picks the step direction in the timer tick and the
    ''' shaded arrow in OnPaint.
    ''' </summary>
    Private arrowPressed As String = ""
    ''' <summary>
    ''' Milliseconds before the first auto-repeat, then between later repeats.
    ''' </summary>
    Private arrowInitialDelay As Integer = 400
    Private arrowRepeatInterval As Integer = 100
    Public Property ThumbColor As Color = Color.FromArgb(176, 176, 176)
    Public Property TrackColor As Color = Color.Black
    Public Property ArrowBackground As Color = Color.FromArgb(255, 255, 255)
    Public Property ArrowPressedBackground As Color = Color.FromArgb(128, 128, 128)
    Public Property ArrowGlyphColor As Color = Color.Black
    Public Event Scroll As ScrollEventHandler
    Public Event ValueChanged As EventHandler
    Public Property Minimum As Integer
        Get
            Return _minimum
        End Get
        Set(value As Integer)
            ' A minimum above the current maximum is ignored; otherwise Value is raised to at
            ' least the new minimum, and the setter clamps it again.
            If value <= _maximum Then
                _minimum = value
                Me.Value = Math.Max(Me.Value, _minimum)
                Me.Invalidate()
            End If
        End Set
    End Property
    Public Property Maximum As Integer
        Get
            Return _maximum
        End Get
        Set(value As Integer)
            ' A maximum below the current minimum is ignored; otherwise Value is lowered through
            ' the setter.
            If value >= _minimum Then
                _maximum = value
                Me.Value = Math.Min(Me.Value, _maximum)
                Me.Invalidate()
            End If
        End Set
    End Property
    Public Property SmallChange As Integer
        Get
            Return _smallChange
        End Get
        Set(value As Integer)
            _smallChange = Math.Max(1, value)
        End Set
    End Property
    Public Property LargeChange As Integer
        Get
            Return _largeChange
        End Get
        Set(value As Integer)
            ' Kept at least 1, and the bar repaints because the thumb size depends on it; Value is
            ' not clamped again until it is next set.
            _largeChange = Math.Max(1, value)
            Me.Invalidate()
        End Set
    End Property
    Public Property Value As Integer
        Get
            Return _value
        End Get
        Set(value As Integer)
            ' Clamps to Minimum through Minimum + (Maximum - Minimum - LargeChange), never below
            ' Minimum, so with 0, 100 and 10 the valid values are 0 to 90. Events fire only on a
            ' real change: ValueChanged first, then Scroll as ThumbPosition with the old and new
            ' values.
            Dim totalRange As Integer = _maximum - _minimum
            Dim effectiveRange As Integer = Math.Max(0, totalRange - _largeChange)
            Dim newValue As Integer = Math.Max(_minimum, Math.Min(_minimum + effectiveRange, value))
            If newValue <> _value Then
                Dim oldValue As Integer = _value
                _value = newValue
                Me.Invalidate()
                RaiseEvent ValueChanged(Me, EventArgs.Empty)
                RaiseEvent Scroll(Me, New ScrollEventArgs(ScrollEventType.ThumbPosition, oldValue, newValue))
            End If
        End Set
    End Property
    Public Sub New()
        SetStyle(ControlStyles.UserPaint Or
                 ControlStyles.AllPaintingInWmPaint Or
                 ControlStyles.OptimizedDoubleBuffer Or
                 ControlStyles.ResizeRedraw, True)
        DoubleBuffered = True
        BackColor = TrackColor
        arrowRepeatTimer = New Timer()
        AddHandler arrowRepeatTimer.Tick, AddressOf ArrowRepeatTimer_Tick
        arrowRepeatTimer.Interval = arrowInitialDelay
    End Sub
    ''' <summary>
    ''' Each tick steps one SmallChange and switches to the repeat interval, so a held arrow repeats
    ''' every 100 ms after a 400 ms pause.
    ''' </summary>
    Private Sub ArrowRepeatTimer_Tick(sender As Object, e As EventArgs)
        If arrowPressed = "Decrement" Then
            Value -= _smallChange
        ElseIf arrowPressed = "Increment" Then
            Value += _smallChange
        End If
        arrowRepeatTimer.Interval = arrowRepeatInterval
    End Sub
    ''' <summary>
    ''' Left empty because OnPaint covers the whole client area with the arrows, track and thumb.
    ''' </summary>
    Protected Overrides Sub OnPaintBackground(e As PaintEventArgs)
    End Sub
    Protected Overrides Sub OnPaint(e As PaintEventArgs)
        Dim g As Graphics = e.Graphics
        g.SmoothingMode = SmoothingMode.AntiAlias
        Dim fullRect As Rectangle = Me.ClientRectangle
        Dim cx As Integer = fullRect.Height
        ' Each arrow box is as tall as the control is wide, capped at 16; with Height 200 and
        ' Width 17 the arrows are 16 tall and the track is 168.
        Dim arrowHeight As Integer = Math.Min(Me.Width, 16)
        Dim decArrowRect As New Rectangle(0, 0, Me.Width, arrowHeight)
        Dim incArrowRect As New Rectangle(0, Height - arrowHeight, Me.Width, arrowHeight)
        Dim thumbTrackTop As Integer = arrowHeight
        Dim thumbTrackHeight As Integer = cx - (arrowHeight * 2)
        Dim thumbTrackRect As New Rectangle(0, thumbTrackTop, Me.Width, thumbTrackHeight)
        Using trackBrush As New SolidBrush(TrackColor)
            g.FillRectangle(trackBrush, thumbTrackRect)
        End Using
        Dim decArrowBrush As Brush
        Dim incArrowBrush As Brush
        If arrowPressed = "Decrement" Then
            decArrowBrush = New SolidBrush(ArrowPressedBackground)
        Else
            decArrowBrush = New SolidBrush(ArrowBackground)
        End If
        If arrowPressed = "Increment" Then
            incArrowBrush = New SolidBrush(ArrowPressedBackground)
        Else
            incArrowBrush = New SolidBrush(ArrowBackground)
        End If
        g.FillRectangle(decArrowBrush, decArrowRect) ' Decrement arrow background
        g.FillRectangle(incArrowBrush, incArrowRect) ' Increment arrow background
        decArrowBrush.Dispose()
        incArrowBrush.Dispose()
        Using glyphBrush As Brush = New SolidBrush(ArrowGlyphColor)
            ' Each glyph is a 10 by 5 triangle centred in its arrow box, pointing up at the top
            ' and down at the bottom.
            Dim decCenter As New PointF(decArrowRect.X + decArrowRect.Width / 2, decArrowRect.Y + decArrowRect.Height / 2)
            Dim decArrowPoints As PointF() = {
                New PointF(decCenter.X - 5, decCenter.Y + 2),
                New PointF(decCenter.X + 5, decCenter.Y + 2),
                New PointF(decCenter.X, decCenter.Y - 3)
            } 'Decrement Arrow
            g.FillPolygon(glyphBrush, decArrowPoints)
            Dim incCenter As New PointF(incArrowRect.X + incArrowRect.Width / 2, incArrowRect.Y + incArrowRect.Height / 2)
            Dim incArrowPoints As PointF() = {
                New PointF(incCenter.X - 5, incCenter.Y - 2),
                New PointF(incCenter.X + 5, incCenter.Y - 2),
                New PointF(incCenter.X, incCenter.Y + 3)
            } 'Increment Arrow
            g.FillPolygon(glyphBrush, incArrowPoints)
        End Using
        ' Thumb height is the track's share LargeChange / (range + LargeChange), at least 10:
        ' range 100 and LargeChange 10 give 168*10/110 = 15.27, stored as 15. The top scales Value
        ' over the free space, so Value 30 gives 30/90 * (168 - 15) = 51.
        Dim totalRange As Integer = _maximum - _minimum
        Dim effectiveRange As Integer = Math.Max(0, totalRange - _largeChange)
        Dim thumbHeight As Integer = 0
        If totalRange + _largeChange > 0 Then
            thumbHeight = thumbTrackHeight * _largeChange / (totalRange + _largeChange)
        Else
            thumbHeight = thumbTrackHeight
        End If
        thumbHeight = Math.Max(thumbHeight, 10)
        Dim maxThumbTop As Integer = thumbTrackHeight - thumbHeight
        Dim thumbTop As Integer = 0
        If effectiveRange > 0 Then
            thumbTop = (_value - _minimum) / effectiveRange * maxThumbTop
        End If
        Dim thumbRect As New Rectangle(0, thumbTrackTop + thumbTop, Me.Width, thumbHeight)
        Using thumbBrush As New SolidBrush(ThumbColor)
            Using path As New GraphicsPath()
                ' The minimum thumb height of 10 equals this arc diameter, so the top and bottom
                ' arcs at most meet.
                Dim cornerRadius As Integer = 10
                path.AddArc(thumbRect.X, thumbRect.Y, cornerRadius, cornerRadius, 180, 90)
                path.AddArc(thumbRect.Right - cornerRadius, thumbRect.Y, cornerRadius, cornerRadius, 270, 90)
                path.AddArc(thumbRect.Right - cornerRadius, thumbRect.Bottom - cornerRadius, cornerRadius, cornerRadius, 0, 90)
                path.AddArc(thumbRect.X, thumbRect.Bottom - cornerRadius, cornerRadius, cornerRadius, 90, 90)
                path.CloseFigure()
                g.FillPath(thumbBrush, path)
            End Using
        End Using
    End Sub
    Protected Overrides Sub OnMouseDown(e As MouseEventArgs)
        MyBase.OnMouseDown(e)
        If e.Button = MouseButtons.Left Then
            Dim arrowHeight As Integer = Math.Min(Me.Width, 16)
            Dim decArrowRect As New Rectangle(0, 0, Me.Width, arrowHeight)
            Dim incArrowRect As New Rectangle(0, Height - arrowHeight, Me.Width, arrowHeight)
            ' A press on an arrow steps once immediately, shades that arrow and starts the repeat
            ' timer with the initial delay; Return skips the thumb and track tests.
            If decArrowRect.Contains(e.Location) Then
                arrowPressed = "Decrement"
                Value -= _smallChange
                arrowRepeatTimer.Interval = arrowInitialDelay
                arrowRepeatTimer.Start()
                Me.Invalidate()
                Return
            ElseIf incArrowRect.Contains(e.Location) Then
                arrowPressed = "Increment"
                Value += _smallChange
                arrowRepeatTimer.Interval = arrowInitialDelay
                arrowRepeatTimer.Start()
                Me.Invalidate()
                Return
            End If
            ' The thumb rectangle is recomputed as in OnPaint, so the hit test matches what is
            ' drawn.
            Dim thumbTrackHeight As Integer = Me.ClientRectangle.Height - (arrowHeight * 2)
            Dim totalRange As Integer = _maximum - _minimum
            Dim effectiveRange As Integer = Math.Max(0, totalRange - _largeChange)
            Dim thumbHeight As Integer = 0
            If totalRange + _largeChange > 0 Then
                thumbHeight = thumbTrackHeight * _largeChange / (totalRange + _largeChange)
            Else
                thumbHeight = thumbTrackHeight
            End If
            thumbHeight = Math.Max(thumbHeight, 10)
            Dim maxThumbTop As Integer = thumbTrackHeight - thumbHeight
            Dim thumbTop As Integer = 0
            If effectiveRange > 0 Then
                thumbTop = (_value - _minimum) / effectiveRange * maxThumbTop
            End If
            Dim thumbRect As New Rectangle(0, arrowHeight + thumbTop, Me.Width, thumbHeight)
            ' A press on the thumb starts a drag; a press above or below it pages by LargeChange,
            ' one step per press.
            If thumbRect.Contains(e.Location) Then
                dragging = True
                dragOffset = e.Y - thumbRect.Y
            Else
                If e.Y < thumbRect.Y Then
                    Value -= _largeChange
                ElseIf e.Y > thumbRect.Bottom Then
                    Value += _largeChange
                End If
            End If
        End If
    End Sub
    Protected Overrides Sub OnMouseMove(e As MouseEventArgs)
        MyBase.OnMouseMove(e)
        If dragging Then
            Dim arrowHeight As Integer = Math.Min(Me.Width, 16)
            Dim thumbTrackHeight As Integer = Me.ClientRectangle.Height - (arrowHeight * 2)
            Dim totalRange As Integer = _maximum - _minimum
            Dim effectiveRange As Integer = Math.Max(0, totalRange - _largeChange)
            Dim thumbHeight As Integer = 0
            If totalRange + _largeChange > 0 Then
                thumbHeight = thumbTrackHeight * _largeChange / (totalRange + _largeChange)
            Else
                thumbHeight = thumbTrackHeight
            End If
            thumbHeight = Math.Max(thumbHeight, 10)
            Dim maxThumbTop As Integer = thumbTrackHeight - thumbHeight
            ' Turns the pointer into a thumb top, clamped to the free track space, and maps it
            ' linearly to a value: top 51 with maxThumbTop 153 and effective range 90 gives
            ' 51*90/153 = 30. With no effective range the value stays at Minimum.
            Dim newThumbTop As Integer = e.Y - dragOffset - arrowHeight
            newThumbTop = Math.Max(0, Math.Min(maxThumbTop, newThumbTop))
            Dim newValue As Integer = 0
            If effectiveRange > 0 Then
                newValue = _minimum + CInt((newThumbTop * effectiveRange) / maxThumbTop)
            Else
                newValue = _minimum
            End If
            Value = newValue
        End If
    End Sub
    Protected Overrides Sub OnMouseUp(e As MouseEventArgs)
        MyBase.OnMouseUp(e)
        If e.Button = MouseButtons.Left Then
            ' Releasing the left button ends any drag and any arrow repeat and clears the arrow
            ' shading.
            dragging = False
            arrowRepeatTimer.Stop()
            arrowPressed = ""
            Me.Invalidate()
        End If
    End Sub
    Protected Overrides Sub OnMouseLeave(e As EventArgs)
        MyBase.OnMouseLeave(e)
        ' Leaving the control stops only the arrow repeat; a drag is ended only by the button
        ' going up.
        If arrowPressed <> "" Then
            arrowRepeatTimer.Stop()
            arrowPressed = ""
            Me.Invalidate()
        End If
    End Sub
    Protected Overrides Sub OnMouseWheel(e As MouseEventArgs)
        MyBase.OnMouseWheel(e)
        ' Each wheel event moves one SmallChange whatever the size of Delta; a positive Delta
        ' (wheel up) lowers Value.
        Value += If(e.Delta > 0, -_smallChange, _smallChange)
    End Sub
End Class
