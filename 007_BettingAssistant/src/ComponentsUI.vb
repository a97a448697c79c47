' Defines three self-painting WinForms controls: a double-buffered panel, a horizontal scrollbar
' and an owner-drawn radio button. The scrollbar keeps its range, step sizes and position in
' private fields. Arrow clicks, the repeat timer, track clicks, thumb drags and the mouse wheel
' all assign Value, whose setter clamps the position, requests a repaint and raises ValueChanged
' then Scroll. OnPaint, OnMouseDown and OnMouseMove each recompute the same arrow width, thumb
' width and thumb position from those fields, so a change to that geometry has to be made in all
' three. The radio button takes its parent's background on every paint and draws its ring, dot and
' text in a darkened shade of that color.
Imports System.Drawing.Drawing2D

''' <summary>
''' Custom panel
''' </summary>
Public Class MyPanel
    Inherits Panel

    ''' <summary>
    ''' Optimized double buffering makes the panel render into an offscreen buffer before showing
    ''' it, which reduces flicker; UpdateStyles applies the changed style bit right away.
    ''' </summary>
    Public Sub New()
        Me.SetStyle(ControlStyles.OptimizedDoubleBuffer, True)
        UpdateStyles()
    End Sub

End Class

''' <summary>
''' My Horizontal Scrollbar
''' </summary>
Public Class MyHScrollBar
    Inherits UserControl

    ''' <summary>
    ''' The Value setter keeps _value between _minimum and _maximum minus _largeChange, not up to
    ''' _maximum itself.
    ''' </summary>
    Private _minimum As Integer = 0
    Private _maximum As Integer = 100
    Private _smallChange As Integer = 1
    Private _largeChange As Integer = 10
    Private _value As Integer = 0
    ''' <summary>
    ''' dragging is set only by a left press on the thumb and cleared by a left release; dragOffset
    ''' is the press X measured from the thumb's left edge, so the thumb keeps its grip point
    ''' instead of jumping to the pointer.
    ''' </summary>
    Private dragging As Boolean = False
    Private dragOffset As Integer = 0
    ''' <summary>
    ''' The timer drives auto-repeat while an arrow button is held; it is created stopped in the
    ''' constructor.
    ''' </summary>
    Private arrowRepeatTimer As Timer
    ''' <summary>
    ''' Holds "Decrement", "Increment" or an empty string; it chooses the repeat direction and which
    ''' button is painted in the pressed color.
    ''' </summary>
    Private arrowPressed As String = ""
    Private arrowInitialDelay As Integer = 400  ' Delay before repeat starts in milliseconds
    Private arrowRepeatInterval As Integer = 100 ' Interval between repeats in milliseconds
    ''' <summary>
    ''' Both colors are read at paint time; BackColor is copied from TrackColor only once, in the
    ''' constructor.
    ''' </summary>
    Public Property ThumbColor As Color = Color.FromArgb(176, 176, 176)
    Public Property TrackColor As Color = Color.Black

    ''' <summary>
    ''' Background color for the arrow buttons.
    ''' </summary>
    ''' <returns></returns>
    Public Property ArrowBackground As Color = Color.FromArgb(255, 255, 255)

    ''' <summary>
    ''' The pressed background color for the arrow buttons.
    ''' </summary>
    ''' <returns></returns>
    Public Property ArrowPressedBackground As Color = Color.FromArgb(128, 128, 128)

    ''' <summary>
    ''' The color of the arrow glyph (the triangle drawn inside the button).
    ''' </summary>
    ''' <returns></returns>
    Public Property ArrowGlyphColor As Color = Color.Black

    ''' <summary>
    ''' Scroll always reports ScrollEventType.ThumbPosition, whatever input caused the change, and
    ''' is raised only after ValueChanged.
    ''' </summary>
    Public Event Scroll As ScrollEventHandler
    Public Event ValueChanged As EventHandler

    ''' <summary>
    ''' A new Minimum above the current Maximum is silently ignored; an accepted one reassigns Value
    ''' so the setter re-clamps it against the new bounds.
    ''' </summary>
    Public Property Minimum As Integer
        Get
            Return _minimum
        End Get
        Set(value As Integer)
            If value <= _maximum Then
                _minimum = value
                Me.Value = Math.Max(Me.Value, _minimum)
                Me.Invalidate()
            End If
        End Set
    End Property

    ''' <summary>
    ''' A new Maximum below Minimum is ignored; lowering it pulls Value down, and the Value setter
    ''' then caps it further at Maximum minus LargeChange.
    ''' </summary>
    Public Property Maximum As Integer
        Get
            Return _maximum
        End Get
        Set(value As Integer)
            If value >= _minimum Then
                _maximum = value
                Me.Value = Math.Min(Me.Value, _maximum)
                Me.Invalidate()
            End If
        End Set
    End Property

    ''' <summary>
    ''' A zero or negative step is stored as 1, so arrow and wheel steps always request a movement.
    ''' </summary>
    Public Property SmallChange As Integer
        Get
            Return _smallChange
        End Get
        Set(value As Integer)
            _smallChange = Math.Max(1, value)
        End Set
    End Property

    ''' <summary>
    ''' Floored at 1 and repainted because the thumb width depends on it; the current Value is not
    ''' re-clamped here, so it can stay above the new upper limit until the next assignment.
    ''' </summary>
    Public Property LargeChange As Integer
        Get
            Return _largeChange
        End Get
        Set(value As Integer)
            _largeChange = Math.Max(1, value)
            Me.Invalidate()
        End Set
    End Property

    Public Property Value As Integer
        Get
            Return _value
        End Get
        Set(value As Integer)
            ' Calculate the effective maximum considering LargeChange
            Dim effectiveMax As Integer = _maximum - _minimum
            ' Subtract LargeChange to prevent reaching the absolute maximum
            effectiveMax = Math.Max(0, effectiveMax - _largeChange)
            ' Example: with Minimum 0, Maximum 100 and LargeChange 10 the cap is 90, so assigning
            ' 150 stores 90 and assigning -5 stores 0; if LargeChange is at least the range, the
            ' cap is 0 and Value is pinned to Minimum.
            Dim newValue As Integer = Math.Max(_minimum, Math.Min(_minimum + effectiveMax, value))
            ' Only a real change repaints and raises events, so repeated steps against a bound
            ' emit nothing.
            If newValue <> _value Then
                Dim oldValue As Integer = _value
                _value = newValue
                Me.Invalidate()
                RaiseEvent ValueChanged(Me, EventArgs.Empty)
                RaiseEvent Scroll(Me, New ScrollEventArgs(ScrollEventType.ThumbPosition, oldValue, newValue))
            End If
        End Set
    End Property

    ''' <summary>
    ''' UserPaint with AllPaintingInWmPaint leaves all drawing to OnPaint, and ResizeRedraw repaints
    ''' on resize because every rectangle is derived from the current size.
    ''' </summary>
    Public Sub New()
        Me.SetStyle(ControlStyles.AllPaintingInWmPaint Or
                    ControlStyles.ResizeRedraw Or
                    ControlStyles.OptimizedDoubleBuffer Or
                    ControlStyles.UserPaint,
                    True)
        Me.DoubleBuffered = True
        Me.BackColor = TrackColor
        ' Initialize the repeat timer
        arrowRepeatTimer = New Timer()
        ' The Tick event marks this as a WinForms timer, so the repeat handler runs on the UI
        ' thread and can assign Value directly.
        AddHandler arrowRepeatTimer.Tick, AddressOf ArrowRepeatTimer_Tick
        arrowRepeatTimer.Interval = arrowInitialDelay
    End Sub

    ''' <summary>
    ''' Holding an arrow gives one step on the press, one after 400 ms, then one every 100 ms,
    ''' because the interval is switched to the repeat interval after the first tick.
    ''' </summary>
    Private Sub ArrowRepeatTimer_Tick(sender As Object, e As EventArgs)
        If arrowPressed = "Decrement" Then
            Me.Value -= _smallChange
        ElseIf arrowPressed = "Increment" Then
            Me.Value += _smallChange
        End If

        ' After initial delay, set to repeat interval
        arrowRepeatTimer.Interval = arrowRepeatInterval
    End Sub

    ''' <summary>
    ''' Left empty so the default background fill is skipped; OnPaint covers the track and both
    ''' buttons itself, which avoids a flash between two paints.
    ''' </summary>
    Protected Overrides Sub OnPaintBackground(pevent As PaintEventArgs)
        ' No need to paint background; handled in OnPaint
    End Sub

    Protected Overrides Sub OnPaint(e As PaintEventArgs)
        Dim g As Graphics = e.Graphics
        g.SmoothingMode = SmoothingMode.AntiAlias

        ' Colors
        Dim trackColor As Color = Me.TrackColor
        Dim arrowBackgroundColor As Color = Me.ArrowBackground
        Dim arrowPressedBackgroundColor As Color = Me.ArrowPressedBackground
        Dim arrowGlyphColor As Color = Me.ArrowGlyphColor

        ' Draw custom background
        Dim bounds As Rectangle = Me.ClientRectangle
        Dim totalWidth As Integer = bounds.Width
        ' Buttons are as wide as the control is tall, capped at 16; for example, at height 20 each
        ' button is 16 px and the track is Width minus 32.
        Dim arrowSize As Integer = Math.Min(Me.Height, 16)

        ' Rectangles for buttons and track
        Dim leftButtonBounds As New Rectangle(0, 0, arrowSize, Me.Height)
        Dim rightButtonBounds As New Rectangle(Me.Width - arrowSize, 0, arrowSize, Me.Height)
        Dim trackBounds As New Rectangle(arrowSize, 0, totalWidth - arrowSize * 2, Me.Height)

        ' Draw track background
        Using trackBrush As New SolidBrush(trackColor)
            g.FillRectangle(trackBrush, trackBounds)
        End Using

        ' Draw arrow backgrounds
        Dim leftArrowBrush As Brush
        Dim rightArrowBrush As Brush

        ' Change background color and glyph color when pressed
        If arrowPressed = "Decrement" Then
            leftArrowBrush = New SolidBrush(arrowPressedBackgroundColor)
        Else
            leftArrowBrush = New SolidBrush(arrowBackgroundColor)
        End If

        If arrowPressed = "Increment" Then
            rightArrowBrush = New SolidBrush(arrowPressedBackgroundColor)
        Else
            rightArrowBrush = New SolidBrush(arrowBackgroundColor)
        End If

        g.FillRectangle(leftArrowBrush, leftButtonBounds)
        g.FillRectangle(rightArrowBrush, rightButtonBounds)
        ' These brushes are disposed by hand rather than with Using because each one is chosen in
        ' a branch.
        leftArrowBrush.Dispose()
        rightArrowBrush.Dispose()

        ' Draw arrow glyphs
        Using arrowGlyphBrush As New SolidBrush(arrowGlyphColor)
            ' Decrement arrow (left)
            Dim leftArrowCenter As New PointF(leftButtonBounds.X + leftButtonBounds.Width / 2.0F, leftButtonBounds.Y + leftButtonBounds.Height / 2.0F)
            ' A fixed-size triangle around the button center, pointing left with its tip 3 px left
            ' of center; the right glyph mirrors it.
            Dim leftArrowPoints() As PointF = {
                New PointF(leftArrowCenter.X + 2, leftArrowCenter.Y - 5),
                New PointF(leftArrowCenter.X + 2, leftArrowCenter.Y + 5),
                New PointF(leftArrowCenter.X - 3, leftArrowCenter.Y)
            }
            g.FillPolygon(arrowGlyphBrush, leftArrowPoints)

            ' Increment arrow (right)
            Dim rightArrowCenter As New PointF(rightButtonBounds.X + rightButtonBounds.Width / 2.0F, rightButtonBounds.Y + rightButtonBounds.Height / 2.0F)
            Dim rightArrowPoints() As PointF = {
                New PointF(rightArrowCenter.X - 2, rightArrowCenter.Y - 5),
                New PointF(rightArrowCenter.X - 2, rightArrowCenter.Y + 5),
                New PointF(rightArrowCenter.X + 3, rightArrowCenter.Y)
            }
            g.FillPolygon(arrowGlyphBrush, rightArrowPoints)
        End Using

        ' Calculate thumb position and size
        Dim range As Integer = _maximum - _minimum
        Dim effectiveMaximum As Integer = Math.Max(0, range - _largeChange)
        ' Thumb size reflects large change
        Dim thumbWidth As Integer = If((range + _largeChange) > 0, CInt((trackBounds.Width * _largeChange) / (range + _largeChange)), trackBounds.Width)
        thumbWidth = Math.Max(thumbWidth, 10)
        Dim thumbTravelRange As Integer = trackBounds.Width - thumbWidth
        ' VB's / gives a Double, so the ratio is not truncated; continuing the example, travel is
        ' 182 and Value 45 gives CInt(45 / 90 × 182) = 91 px from the track start.
        Dim thumbPosition As Integer = If(effectiveMaximum > 0, CInt(((_value - _minimum) / effectiveMaximum) * thumbTravelRange), 0)
        Dim thumbBounds As New Rectangle(trackBounds.X + thumbPosition, 0, thumbWidth, Me.Height)

        ' Draw thumb with rounded corners
        Using thumbBrush As New SolidBrush(Me.ThumbColor)
            Using path As New GraphicsPath()
                ' AddArc takes the bounding-box size, so a box of 10 gives corners with a 5 px
                ' radius.
                Dim radius As Integer = 10 ' Corner radius
                path.AddArc(thumbBounds.X, thumbBounds.Y, radius, radius, 180, 90)
                path.AddArc(thumbBounds.Right - radius, thumbBounds.Y, radius, radius, 270, 90)
                path.AddArc(thumbBounds.Right - radius, thumbBounds.Bottom - radius, radius, radius, 0, 90)
                path.AddArc(thumbBounds.X, thumbBounds.Bottom - radius, radius, radius, 90, 90)
                path.CloseFigure()
                g.FillPath(thumbBrush, path)
            End Using
        End Using
    End Sub

    Protected Overrides Sub OnMouseDown(e As MouseEventArgs)
        MyBase.OnMouseDown(e)
        If e.Button = MouseButtons.Left Then
            Dim arrowSize As Integer = Math.Min(Me.Height, 16)

            ' Define button bounds
            Dim leftButtonBounds As New Rectangle(0, 0, arrowSize, Me.Height)
            Dim rightButtonBounds As New Rectangle(Me.Width - arrowSize, 0, arrowSize, Me.Height)

            ' Hit testing checks the arrow buttons first, then the thumb, then the rest of the
            ' track.
            If leftButtonBounds.Contains(e.Location) Then
                ' Decrement
                arrowPressed = "Decrement"
                ' The first step happens right on the press; the timer then supplies the delayed
                ' repeats.
                Me.Value -= _smallChange
                arrowRepeatTimer.Interval = arrowInitialDelay
                arrowRepeatTimer.Start()

                ' Invalidate to redraw the button with the pressed effect
                Me.Invalidate()
                ' Returning here means an arrow press can never also start a drag.
                Exit Sub
            ElseIf rightButtonBounds.Contains(e.Location) Then
                ' Increment
                arrowPressed = "Increment"
                Me.Value += _smallChange
                arrowRepeatTimer.Interval = arrowInitialDelay
                arrowRepeatTimer.Start()

                ' Invalidate to redraw the button with the pressed effect
                Me.Invalidate()
                Exit Sub
            Else
                ' Handle thumb dragging and page up/down
                Dim trackWidth1 As Integer = Me.ClientRectangle.Width - arrowSize * 2

                Dim m_range1 As Integer = _maximum - _minimum
                Dim effectiveMaximum11 As Integer = Math.Max(0, m_range1 - _largeChange)
                ' Thumb size reflects large change
                Dim thumbWidth1 As Integer = If((m_range1 + _largeChange) > 0, CInt((trackWidth1 * _largeChange) / (m_range1 + _largeChange)), trackWidth1)
                thumbWidth1 = Math.Max(thumbWidth1, 10)
                Dim thumbRange1 As Integer = trackWidth1 - thumbWidth1
                Dim thumbPos1 As Integer = If(effectiveMaximum11 > 0, CInt((_value - _minimum) / effectiveMaximum11 * thumbRange1), 0)

                Dim thumbBounds As New Rectangle(arrowSize + thumbPos1, 0, thumbWidth1, Me.Height)

                If thumbBounds.Contains(e.Location) Then
                    ' Start dragging
                    dragging = True
                    ' Storing the offset keeps the grabbed point under the pointer during
                    ' OnMouseMove.
                    dragOffset = e.X - thumbBounds.X
                ElseIf e.X < thumbBounds.X Then
                    ' Page decrement
                    Me.Value -= _largeChange
                ElseIf e.X > thumbBounds.Right Then
                    ' Page increment
                    Me.Value += _largeChange
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Inverts the paint mapping: the pointer X minus the grip offset and the arrow width becomes a
    ''' thumb position, which is scaled back to a value. In the earlier example, thumb position 91
    ''' gives 0 + CInt(91 × 90 / 182) = 45.
    ''' </summary>
    Protected Overrides Sub OnMouseMove(e As MouseEventArgs)
        MyBase.OnMouseMove(e)
        If dragging Then
            Dim arrowSize As Integer = Math.Min(Me.Height, 16)
            Dim trackWidth As Integer = Me.ClientRectangle.Width - arrowSize * 2

            Dim m_range As Integer = _maximum - _minimum
            Dim m_effectiveMaximum As Integer = Math.Max(0, m_range - _largeChange)
            ' Thumb size reflects large change
            Dim thumbWidth As Integer = If((m_range + _largeChange) > 0, CInt((trackWidth * _largeChange) / (m_range + _largeChange)), trackWidth)
            thumbWidth = Math.Max(thumbWidth, 10)
            Dim thumbRange As Integer = trackWidth - thumbWidth

            Dim newThumbPos As Integer = e.X - dragOffset - arrowSize
            ' Clamping to 0 through the travel range keeps the derived value inside Minimum to the
            ' cap, even when the pointer is past either end.
            newThumbPos = Math.Max(0, Math.Min(thumbRange, newThumbPos))
            ' When the range does not exceed LargeChange there is no travel to map, so the value
            ' stays at Minimum.
            Dim newValue As Integer = If(m_effectiveMaximum > 0, _minimum + CInt((newThumbPos * m_effectiveMaximum) / thumbRange), _minimum)
            Me.Value = newValue
        End If
    End Sub

    ''' <summary>
    ''' A left release ends both a drag and any arrow repeat, and clears the pressed look.
    ''' </summary>
    Protected Overrides Sub OnMouseUp(e As MouseEventArgs)
        MyBase.OnMouseUp(e)
        If e.Button = MouseButtons.Left Then
            ' Stop dragging and stop timer
            dragging = False
            arrowRepeatTimer.Stop()
            arrowPressed = ""
            Invalidate() ' Redraw to reflect unpressed button state
        End If
    End Sub

    ''' <summary>
    ''' Only the arrow repeat is cancelled here; dragging is not touched and ends only in OnMouseUp.
    ''' </summary>
    Protected Overrides Sub OnMouseLeave(e As EventArgs)
        MyBase.OnMouseLeave(e)
        ' Stop the repeat action if the mouse leaves while buttons are pressed
        If arrowPressed <> "" Then
            arrowRepeatTimer.Stop()
            arrowPressed = ""
            Invalidate()
        End If
    End Sub

    ''' <summary>
    ''' A positive delta (wheel away from the user) moves toward Minimum, by one SmallChange per
    ''' event whatever the delta size.
    ''' </summary>
    Protected Overrides Sub OnMouseWheel(e As MouseEventArgs)
        MyBase.OnMouseWheel(e)
        Value += If(e.Delta > 0, -_smallChange, _smallChange)
    End Sub

End Class

''' <summary>
''' My Radio Button
''' </summary>
Public Class MyRadioButton
    Inherits RadioButton

    ''' <summary>
    ''' With UserPaint set, OnPaint below draws the whole control over whatever the base class
    ''' renders.
    ''' </summary>
    Public Sub New()
        Me.SetStyle(ControlStyles.OptimizedDoubleBuffer Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.UserPaint, True)
    End Sub

    ''' <summary>
    ''' The base paint runs first and is then covered by filling the whole client area; the empty
    ''' Catch means any exception during drawing, such as reading Parent while it is Nothing, leaves
    ''' the paint incomplete without an error.
    ''' </summary>
    Protected Overrides Sub OnPaint(ByVal pevent As System.Windows.Forms.PaintEventArgs)
        Try
            MyBase.OnPaint(pevent)

            ' Checking for inequality before assigning means the BackColor change, which
            ' invalidates the control, happens only once rather than on every paint.
            If Me.BackColor <> Me.Parent.BackColor Then
                Me.BackColor = Me.Parent.BackColor
            End If

            ' Set the rendering quality (optional)
            pevent.Graphics.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
            pevent.Graphics.CompositingQuality = Drawing2D.CompositingQuality.HighQuality

            ' Calculate colors
            Dim darkerBackColor As Color = DarkenColor(Me.Parent.BackColor, 0.6)

            ' Define the radio button bounds
            Dim radioButtonBounds As New Rectangle(Me.ClientRectangle.Left + 1, Me.ClientRectangle.Top + 1, Me.ClientRectangle.Height - 2, Me.ClientRectangle.Height - 2)

            ' Create a pen for the border (darker color)
            Dim borderPen As New Pen(darkerBackColor, 2)

            ' Fill the button's background with the control's background color
            Dim lighterBackColor As Color = Me.Parent.BackColor
            Dim backgroundBrush As New SolidBrush(lighterBackColor)
            pevent.Graphics.FillRectangle(backgroundBrush, Me.ClientRectangle)

            ' Draw the border of the radio button
            pevent.Graphics.DrawEllipse(borderPen, radioButtonBounds)

            ' If checked, draw the filling
            If Me.Checked Then
                ' Create a brush for the filling (same as the border)
                Dim fillBrush As New SolidBrush(darkerBackColor)

                ' Fill the center of the radio button
                Dim fillBounds As New Rectangle(radioButtonBounds.Left + 2, radioButtonBounds.Top + 2, radioButtonBounds.Width - 4, radioButtonBounds.Height - 4)
                pevent.Graphics.FillEllipse(fillBrush, fillBounds)

                ' Dispose resources
                fillBrush.Dispose()
            End If

            ' Draw the text
            Dim textRectangle As New Rectangle(radioButtonBounds.Right + 3, radioButtonBounds.Top, Me.ClientRectangle.Width - radioButtonBounds.Width - 3, Me.ClientRectangle.Height)
            Dim textBrush As New SolidBrush(Me.ForeColor)
            Dim sf As New StringFormat()
            sf.LineAlignment = StringAlignment.Center

            ' Draw the text within the remaining rectangle
            pevent.Graphics.DrawString(Me.Text, Me.Font, textBrush, textRectangle, sf)

            ' Dispose resources
            textBrush.Dispose()
            sf.Dispose()
            borderPen.Dispose()
            backgroundBrush.Dispose()

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Each RGB channel is multiplied by the factor and alpha is kept; a factor between 0 and 1
    ''' keeps every channel within 0 to 255.
    ''' </summary>
    Private Function DarkenColor(color As Color, factor As Double) As Color
        Dim r As Integer = CInt(color.R * factor)
        Dim g As Integer = CInt(color.G * factor)
        Dim b As Integer = CInt(color.B * factor)
        Return Color.FromArgb(color.A, r, g, b)
    End Function

    ''' <summary>
    ''' Each channel moves toward 255 by the factor; for example, 100 with a factor of 0.5 gives 100
    ''' + 155 × 0.5 = 177.5, which CInt rounds to 178.
    ''' </summary>
    Private Function LightenColor(color As Color, factor As Double) As Color
        Dim r As Integer = CInt(color.R + (255 - color.R) * factor)
        Dim g As Integer = CInt(color.G + (255 - color.G) * factor)
        Dim b As Integer = CInt(color.B + (255 - color.B) * factor)
        Return Color.FromArgb(color.A, r, g, b)
    End Function

End Class
