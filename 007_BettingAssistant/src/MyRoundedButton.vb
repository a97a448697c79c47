' Draws a WinForms button in one of three custom looks chosen by flags: an image framed in a
' rounded panel, a two-tone split face, or a rounded flat face. All drawing happens in the Paint
' handler after the base button has painted, so whichever branch runs covers the standard look; if
' no flag is set, the standard button stays visible. Each look draws its text from `Me.Text` split
' on line feeds, in up to two centred rows. Back and lay buttons take their colours from
' `My.Settings` instead of `BackColor`. The property setters call `Refresh`, so a change repaints
' at once.
Imports System.Drawing.Drawing2D

Public Class MyRoundedButton
    Inherits System.Windows.Forms.Button
    Private twoTone_ As Boolean
    Private roundedFlat_ As Boolean
    Private borderRadius_ As Single
    Private borderColor_ As Color
    Private borderSize_ As Integer
    Private fixedForeColor_ As Color
    Private isBackButton_, isLayButton_ As Boolean
    Private highlighted_ As Boolean
    Private mouseIsOver As Boolean
    ''' <summary>
    ''' Public fields with no setter, so changing them does not repaint; the new value shows on the
    ''' next paint.
    ''' </summary>
    Public imageNoBorder As Boolean
    Public imageBackGroundColor As Color
    Private Const WM_RBUTTONDOWN As Integer = 516

    ''' <summary>
    ''' Every property below stores its value and then calls `Refresh`, so the control repaints
    ''' synchronously on each assignment.
    ''' </summary>
    Public Property twoTone() As Boolean
        Get
            Return twoTone_
        End Get
        Set(value As Boolean)
            twoTone_ = value
            Refresh()
        End Set
    End Property

    Public Property roundedFlat() As Boolean
        Get
            Return roundedFlat_
        End Get
        Set(value As Boolean)
            roundedFlat_ = value
            Refresh()
        End Set
    End Property

    Public Property borderRadius() As Single
        Get
            Return borderRadius_
        End Get
        Set(value As Single)
            borderRadius_ = value
            Refresh()
        End Set
    End Property

    Public Property borderColor() As Color
        Get
            Return borderColor_
        End Get
        Set(value As Color)
            borderColor_ = value
            Refresh()
        End Set
    End Property

    Public Property borderSize() As Integer
        Get
            Return borderSize_
        End Get
        Set(value As Integer)
            borderSize_ = value
            Refresh()
        End Set
    End Property

    Public Property highlighted() As Boolean
        Get
            Return highlighted_
        End Get
        Set(value As Boolean)
            highlighted_ = value
            Refresh()
        End Set
    End Property

    Public Property fixedForeColor() As Color
        Get
            Return fixedForeColor_
        End Get
        Set(color As Color)
            fixedForeColor_ = color
            Refresh()
        End Set
    End Property

    Public Property isBackButton() As Boolean
        Get
            Return isBackButton_
        End Get
        Set(isButton As Boolean)
            ' Refreshes only when the value actually changes, so assigning the same flag
            ' repeatedly causes no repaint.
            If isBackButton_ <> isButton Then
                isBackButton_ = isButton
                Refresh()
            End If
        End Set
    End Property

    Public Property isLayButton() As Boolean
        Get
            Return isLayButton_
        End Get
        Set(isButton As Boolean)
            If isLayButton_ <> isButton Then
                isLayButton_ = isButton
                Refresh()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Defaults: 10-pixel corner radius, black border colour, border off (size 0), and a white
    ''' frame behind images.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        borderColor_ = Color.Black
        borderSize_ = 0
        borderRadius_ = 10.0F
        imageBackGroundColor = Color.White
        ' A button that is not selectable never takes focus, so clicking it leaves focus where it
        ' was.
        SetStyle(ControlStyles.Selectable, False)
        UpdateStyles()
    End Sub

    Private Sub MyButton_MouseEnter(sender As Object, e As EventArgs) Handles MyBase.MouseEnter

        ' Only the two-tone look reads this flag; it picks the border colour on the next paint.
        mouseIsOver = True

    End Sub

    Private Sub MyButton_MouseLeave(sender As Object, e As EventArgs) Handles MyBase.MouseLeave

        mouseIsOver = False

    End Sub

    ''' <summary>
    ''' Builds a closed rounded outline from four corner arcs, each in a radius-by-radius square, so
    ''' `radius` here acts as the arc diameter. The right and bottom arcs are placed from
    ''' `rect.Width` and `rect.Height` alone, without adding `rect.X` or `rect.Y`.
    ''' </summary>
    Private Function getFigurePath(rect As RectangleF, radius As Single) As GraphicsPath
        Dim path As New GraphicsPath()
        path.StartFigure()
        path.AddArc(rect.X, rect.Y, radius, radius, 180, 90)
        path.AddArc(rect.Width - radius, rect.Y, radius, radius, 270, 90)
        path.AddArc(rect.Width - radius, rect.Height - radius, radius, radius, 0, 90)
        path.AddArc(rect.X, rect.Height - radius, radius, radius, 90, 90)
        path.CloseFigure()
        Return path
    End Function

    ''' <summary>
    ''' Fills a rounded rectangle whose corner arcs sit in squares of twice `radius`. For example,
    ''' with radius 10 on an 80x30 rectangle at the origin, the arc squares are 20x20 at (0,0),
    ''' (60,0), (60,10) and (0,10).
    ''' </summary>
    Private Sub DrawRoundedRectangle(g As Graphics, rect As Rectangle, radius As Integer, fillColor As Color)
        Dim path As New GraphicsPath()
        Dim x = rect.Left
        Dim y = rect.Top
        Dim width = rect.Width
        Dim height = rect.Height
        Dim diameter = radius * 2

        path.AddArc(x, y, diameter, diameter, 180, 90)
        path.AddArc(x + width - diameter, y, diameter, diameter, 270, 90)
        path.AddArc(x + width - diameter, y + height - diameter, diameter, diameter, 0, 90)
        path.AddArc(x, y + height - diameter, diameter, diameter, 90, 90)
        ' Closing the figure adds the straight edges between the corner arcs, which gives a
        ' fillable shape.
        path.CloseAllFigures()

        ' Create a brush to fill the rounded rectangle
        Using brush As New SolidBrush(fillColor)
            g.FillPath(brush, path)
        End Using

        path.Dispose()
    End Sub


    ''' <summary>
    ''' Scales each RGB channel by (1 - darkenAmount) and keeps alpha. For example, R=200 with 0.1
    ''' gives 180. A darkenAmount between 0 and 1 keeps channels in 0–255; values outside that range
    ''' can push a channel out of range, and `Color.FromArgb` then throws.
    ''' </summary>
    Public Function darkenByPercent(originalColor As Color, darkenAmount As Single) As Color
        Dim red As Integer = CInt(originalColor.R * (1 - darkenAmount))
        Dim green As Integer = CInt(originalColor.G * (1 - darkenAmount))
        Dim blue As Integer = CInt(originalColor.B * (1 - darkenAmount))

        ' Create a new color with the same alpha but darkened color components
        Dim darkenedColor As Color = Color.FromArgb(originalColor.A, red, green, blue)

        Return darkenedColor
    End Function


    ''' <summary>
    ''' Quality settings apply to every branch. `Parent.BackColor` is read in each custom look, so
    ''' the button needs a parent when one of those flags is set.
    ''' </summary>
    Private Sub MyButton_Paint(sender As Object, e As PaintEventArgs) Handles Me.Paint
        e.Graphics.SmoothingMode = SmoothingMode.AntiAlias
        e.Graphics.PixelOffsetMode = PixelOffsetMode.HighQuality
        e.Graphics.TextRenderingHint = System.Drawing.Text.TextRenderingHint.ClearTypeGridFit
        e.Graphics.InterpolationMode = InterpolationMode.High

        ' The image mode takes priority: when it is set, `twoTone` and `roundedFlat` are ignored.
        If imageNoBorder Then

            ' Draw background outside the button to make rounded corners not obvious.
            '*********************************************************************

            If FlatStyle = FlatStyle.Flat Then
                ' Fills the clip area so the corners outside the rounded shape blend in. Flat
                ' style uses `FlatAppearance.BorderColor`, and other styles use the parent's
                ' background.
                Using clipBrush As New SolidBrush(FlatAppearance.BorderColor)
                    e.Graphics.FillRectangle(clipBrush, e.ClipRectangle)
                End Using
            Else
                Using clipBrush As New SolidBrush(Parent.BackColor)
                    e.Graphics.FillRectangle(clipBrush, e.ClipRectangle)
                End Using
            End If

            ' All shapes are sized from ClientRectangle, so they match the button even when only
            ' part of the control is being repainted.
            DrawRoundedRectangle(e.Graphics, ClientRectangle, borderRadius, imageBackGroundColor)

            ' Insets the image 3 pixels on every side, so a rim of `imageBackGroundColor` shows
            ' around it.
            Dim rectImage As Rectangle = New Rectangle(ClientRectangle.X + 3,
                               ClientRectangle.Y + 3, ClientRectangle.Width - 6,
                               ClientRectangle.Height - 6)

            ' `Image` takes precedence over `BackgroundImage`; if neither is set, only the rounded
            ' frame is drawn.
            If Not IsNothing(Image) Then
                e.Graphics.DrawImage(Image, rectImage)
            ElseIf Not IsNothing(BackgroundImage) Then
                e.Graphics.DrawImage(BackgroundImage, rectImage)
            End If

        Else

            If twoTone_ Then

                ' Create a rectangle on the button
                '*********************************************************************

                Dim rect As Rectangle = ClientRectangle
                ' Shrinking by one pixel keeps the right and bottom lines of `DrawRectangle`
                ' inside the client area.
                Dim rect2 As Rectangle = New Rectangle(rect.X, rect.Y, rect.Width - 1, rect.Height - 1)
                ' The inner face starts 2 pixels in, leaving room for the 1-pixel border plus a
                ' gap. For example, an 80x30 client gives rect2 79x29 and rect3 76x26 at (2,2).
                Dim rect3 As Rectangle = New Rectangle(rect2.X + 2,
                               rect2.Y + 2,
                               rect2.Width - 3,
                               rect2.Height - 3)


                Dim stringFormat As New StringFormat()
                Dim rectColor As Color

                ' The border turns orange while the mouse is over the button and is dark grey
                ' otherwise.
                If mouseIsOver Then
                    rectColor = Color.Orange
                Else
                    rectColor = Color.DarkGray
                End If

                ' A line feed in `Text` selects the two-row layout; with three or more parts, only
                ' the first two are drawn.
                Dim parts As String() = Split(Me.Text, vbLf)

                stringFormat.Alignment = StringAlignment.Center
                stringFormat.LineAlignment = StringAlignment.Center

                ' The highlighted state darkens the parent-coloured background, using
                ' `darkenColor`, as well as both face halves.
                If highlighted_ = False Then
                    Using backBrush As New SolidBrush(Me.Parent.BackColor)
                        e.Graphics.FillRectangle(backBrush, rect)
                    End Using
                Else
                    Using backBrush As New SolidBrush(darkenColor(Parent.BackColor))
                        e.Graphics.FillRectangle(backBrush, rect)
                    End Using
                End If

                Dim topBrush As SolidBrush
                Dim bottomBrush As SolidBrush
                Dim bottomColor As Color

                ' A back button checked first wins over lay if both flags are set. Plain buttons
                ' use their own `BackColor` for the lower half.
                If isBackButton_ = True Or isLayButton_ Then

                    If isBackButton_ = True Then
                        bottomBrush = New SolidBrush(Parent.BackColor)
                        bottomColor = My.Settings.backOddsColor
                    Else
                        bottomBrush = New SolidBrush(Parent.BackColor)
                        bottomColor = My.Settings.layOddsColor
                    End If

                Else

                    bottomBrush = New SolidBrush(Parent.BackColor)
                    bottomColor = BackColor

                End If

                ' The top half is a lighter shade of the bottom colour, which gives the two-tone
                ' effect.
                If highlighted_ = False Then
                    topBrush = New SolidBrush(ControlPaint.Light(bottomColor))
                Else
                    topBrush = New SolidBrush(darkenColor(ControlPaint.Light(bottomColor)))
                End If
                ' The face is split into two halves of rect3. `Height / 2` is a Double that is
                ' converted to Integer, so odd heights round; for example, 27 gives 13.5, which
                ' rounds to 14.
                Dim brushRect As Rectangle = New Rectangle(rect3.X, rect3.Y, rect3.Width, rect3.Height / 2)

                e.Graphics.FillRectangle(topBrush, brushRect)
                brushRect = New Rectangle(rect3.X, rect3.Y + rect3.Height / 2, rect3.Width, rect3.Height / 2)
                If highlighted_ = False Then
                    Using bottomFill As New SolidBrush(bottomColor)
                        e.Graphics.FillRectangle(bottomFill, brushRect)
                    End Using
                Else
                    Using bottomFill As New SolidBrush(darkenColor(bottomColor))
                        e.Graphics.FillRectangle(bottomFill, brushRect)
                    End Using
                End If

                Using rectPen As New Pen(rectColor), rectBrush As New SolidBrush(rectColor)
                    ' Draw the border with clipped corners
                    e.Graphics.DrawRectangle(rectPen, rect2)
                    ' At each corner, the outermost pixel is repainted in the parent colour and
                    ' the diagonal inner pixel in the border colour, which clips the square
                    ' corners.
                    e.Graphics.FillRectangle(bottomBrush, rect2.X, rect2.Y, 1, 1)
                    e.Graphics.FillRectangle(rectBrush, rect2.X + 1, rect2.Y + 1, 1, 1)
                    e.Graphics.FillRectangle(bottomBrush, rect2.Right, rect2.Y, 1, 1)
                    e.Graphics.FillRectangle(rectBrush, rect2.Right - 1, rect2.Y + 1, 1, 1)
                    e.Graphics.FillRectangle(bottomBrush, rect2.Right, rect2.Bottom, 1, 1)
                    e.Graphics.FillRectangle(rectBrush, rect2.Right - 1, rect2.Bottom - 1, 1, 1)
                    e.Graphics.FillRectangle(bottomBrush, rect2.X, rect2.Bottom, 1, 1)
                    e.Graphics.FillRectangle(rectBrush, rect2.X + 1, rect2.Bottom - 1, 1, 1)
                End Using

                Dim fontBrush As SolidBrush

                ' An empty `fixedForeColor` (the default) falls back to the control's `ForeColor`.
                If Not fixedForeColor_.IsEmpty() Then
                    fontBrush = New SolidBrush(fixedForeColor_)
                Else
                    fontBrush = New SolidBrush(ForeColor)
                End If

                ' Draw the text on the button in the specified drawing area
                ' Split text into parts
                If parts.Length = 1 Then
                    e.Graphics.DrawString(Me.Text, Font, fontBrush, rect, stringFormat)
                Else
                    ' Each row gets half the height after a 2-pixel margin at top and bottom. For
                    ' example, a height of 30 gives two 13-pixel rows starting at y=2 and y=15.
                    Dim rectTop As Rectangle = New Rectangle(rect.X, rect.Y + 2, rect.Width, (rect.Height - 4) / 2)
                    Dim rectBottom As Rectangle = New Rectangle(rect.X, rectTop.Bottom, rect.Width, (rect.Height - 4) / 2)
                    e.Graphics.DrawString(parts(0), Font, fontBrush, rectTop, stringFormat)
                    e.Graphics.DrawString(parts(1), Font, fontBrush, rectBottom, stringFormat)
                End If
                fontBrush.Dispose()
                topBrush.Dispose()
                bottomBrush.Dispose()
                stringFormat.Dispose()


            End If

            ' When `twoTone` is also set, this branch paints over the two-tone face.
            If roundedFlat_ Then

                ' Draw the rounded background
                Dim recFill As New RectangleF(0, 0, Width, Height)
                Dim recBorder As New RectangleF(1, 1, Width - 0.8F, Height - 1)

                Dim fillColor = BackColor

                ' A back button uses the settings back colour darkened by 10%. A lay button uses
                ' the lay colour unchanged; it is assigned last, so lay wins if both flags are
                ' set.
                If isBackButton Then
                    fillColor = darkenByPercent(My.Settings.backOddsColor, 0.1F)
                End If

                If isLayButton Then
                    fillColor = My.Settings.layOddsColor
                End If

                ' The outline arc size is (borderRadius - 1) * 2. With the default radius 10 that
                ' gives 18, slightly inside the 20-pixel fill arcs drawn by
                ' `DrawRoundedRectangle`.
                Using pathBorder As GraphicsPath = getFigurePath(recBorder, (borderRadius - 1) * 2)
                    Using penBorder As Pen = New Pen(fillColor, 2)
                        Using penBorderOutline As Pen = New Pen(borderColor)
                            Using stringFormat As New StringFormat
                                stringFormat.Alignment = StringAlignment.Center
                                stringFormat.LineAlignment = StringAlignment.Center

                                Dim foreBrush As SolidBrush
                                If Not fixedForeColor_.IsEmpty() Then
                                    foreBrush = New SolidBrush(fixedForeColor_)
                                Else
                                    foreBrush = New SolidBrush(ForeColor)
                                End If
                                penBorderOutline.Alignment = PenAlignment.Inset


                                ' Clearing the clip area with the parent colour hides the base
                                ' button's drawing outside the rounded fill.
                                Using parentBrush As New SolidBrush(Parent.BackColor)
                                    e.Graphics.FillRectangle(parentBrush, e.ClipRectangle)
                                End Using


                                DrawRoundedRectangle(e.Graphics, ClientRectangle, borderRadius, fillColor)

                                ' `borderSize` acts only as an on/off switch here; the outline pen
                                ' keeps its default width of 1.
                                If borderSize >= 1 Then e.Graphics.DrawPath(penBorderOutline, pathBorder)

                                Dim parts As String() = Split(Me.Text, vbLf)

                                ' Draw the text on the button in the specified drawing area
                                ' Split text into parts


                                If parts.Length = 1 Then
                                    e.Graphics.DrawString(Me.Text, Font, foreBrush, ClientRectangle, stringFormat)
                                Else
                                    Dim recTop As Rectangle = New Rectangle(ClientRectangle.X,
                                               ClientRectangle.Y + 2,
                                               ClientRectangle.Width,
                                               (ClientRectangle.Height - 4) / 2)
                                    Dim recBottom As Rectangle = New Rectangle(ClientRectangle.X,
                                               recTop.Bottom,
                                               ClientRectangle.Width,
                                               (ClientRectangle.Height - 4) / 2)

                                    e.Graphics.DrawString(parts(0), Font, foreBrush, recTop, stringFormat)
                                    e.Graphics.DrawString(parts(1), Font, foreBrush, recBottom, stringFormat)
                                End If
                                foreBrush.Dispose()

                            End Using
                        End Using
                    End Using
                End Using
            End If
        End If

    End Sub

    ''' <summary>
    ''' Subtracts 50 from each channel that is at least 50 and leaves smaller channels unchanged, so
    ''' nothing underflows. The result is always fully opaque.
    ''' </summary>
    Private Function darkenColor(col As Color) As Color
        ' Get the RGB color values
        Dim red As Byte = col.R
        Dim green As Byte = col.G
        Dim blue As Byte = col.B

        ' Adjust the brightness (darker value)
        Const darkenAmount As Integer = 50

        ' Only darken the components that stay within the valid range (0-255)
        If red >= darkenAmount Then
            ' For example, red 60 becomes 10, while red 40 stays 40.
            red = CByte(red - darkenAmount)
        End If
        If green >= darkenAmount Then
            green = CByte(green - darkenAmount)
        End If
        If blue >= darkenAmount Then
            blue = CByte(blue - darkenAmount)
        End If

        ' Create a darker, opaque color
        Dim darkerColor As Color = Color.FromArgb(red, green, blue)

        Return darkerColor
    End Function


End Class
