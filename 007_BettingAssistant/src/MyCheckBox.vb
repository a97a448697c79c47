' Draws a CheckBox entirely by hand. The client area is filled with the parent's back color, a
' square box with a rounded border sits at the left, and the text follows to its right. While
' Checked is true, a Wingdings glyph is centered in the box. The box's fill is the parent color
' nudged away from its own brightness, and the box's size comes from the control height and the
' number of text lines. Small private helpers build the rounded outline and scale the colors.
Imports System.Drawing
Imports System.Windows.Forms
Imports System.Drawing.Drawing2D
Imports System.Math

Public Class MyCheckBox
    Inherits CheckBox

    Public Sub New()
        ' UserPaint hands all drawing to OnPaint, and double buffering with AllPaintingInWmPaint
        ' avoids flicker from a separate background erase.
        SetStyle(ControlStyles.OptimizedDoubleBuffer Or ControlStyles.UserPaint Or ControlStyles.AllPaintingInWmPaint, True)
        UpdateStyles()
    End Sub

    Protected Overrides Sub OnPaint(pevent As PaintEventArgs)
        MyBase.OnPaint(pevent)

        pevent.Graphics.SmoothingMode = SmoothingMode.AntiAlias
        pevent.Graphics.CompositingQuality = CompositingQuality.HighQuality

        'Determine the number of lines
        Dim lines() As String = Split(Text, vbLf)
        ' Lines are counted on line-feed characters only, so a text with one line feed counts as
        ' two lines.
        Dim linecount As Integer = lines.Length

        Dim baseColor As Color = If(Parent IsNot Nothing, Parent.BackColor, BackColor)
        ' Dark parents get a fill moved 5% toward white, and light parents get 95% of their value.
        ' For example, a channel of 255 becomes 242 and a channel of 40 becomes 51.
        If baseColor.GetBrightness() < 0.5 Then
            baseColor = LightenColor(baseColor, 0.05)
        Else
            baseColor = DarkenColor(baseColor, 0.95)
        End If

        Dim baseShape As New SolidBrush(Parent.BackColor)
        Dim baseText As New SolidBrush(Parent.ForeColor)
        Dim baseLine As New Pen(DarkenColor(Parent.BackColor, 0.6), 2)
        Dim boxBrush As New SolidBrush(baseColor)
        Dim contentArea As New Rectangle(ClientRectangle.Left, ClientRectangle.Top, ClientRectangle.Width, ClientRectangle.Height)

        Dim boxArea As Rectangle
        'Ensure that the ractangle picking area is kept square
        If linecount = 1 Then
            ' With a height of 20, the box is 16 by 16 and sits one pixel below the top.
            boxArea = New Rectangle(contentArea.Left, contentArea.Top + 1, contentArea.Height - 4, contentArea.Height - 4)
        Else
            ' Splitting the height across the lines keeps the box square. A height of 34 with 2
            ' lines gives a 16 by 16 box.
            boxArea = New Rectangle(contentArea.Left, contentArea.Top + 1, (contentArea.Height - 2) / linecount, (contentArea.Height - 2) / linecount)
        End If

        'Background color
        pevent.Graphics.FillRectangle(baseShape, contentArea)

        'Checkbox background
        pevent.Graphics.FillRectangle(boxBrush, boxArea)

        'Rounded checkbox border
        Dim path As GraphicsPath = RoundedRect(boxArea, 4)
        pevent.Graphics.DrawPath(baseLine, path)
        path.Dispose()

        'Draw text
        pevent.Graphics.DrawString(Text, Font, baseText, boxArea.Right + 3, boxArea.Top)

        If Checked = True Then
            Dim drawFonts As String = "ü"
            Dim strFormat As New StringFormat()
            strFormat.Alignment = StringAlignment.Center
            strFormat.LineAlignment = StringAlignment.Center
            Dim newFont As New Font("Wingdings", Font.Size)
            pevent.Graphics.DrawString(drawFonts, newFont, baseText, boxArea, strFormat)
            newFont.Dispose()
            strFormat.Dispose()
        End If

        baseShape.Dispose()
        baseText.Dispose()
        baseLine.Dispose()
        boxBrush.Dispose()

    End Sub

    Private Function RoundedRect(ByVal bounds As Rectangle, ByVal radius As Integer) As GraphicsPath
        Dim diameter As Integer = radius * 2
        Dim path As New GraphicsPath

        'Sanity check the radius
        If radius = 0 Then
            path.AddRectangle(bounds)

            Return path
        End If

        ' Each corner is a quarter arc of a circle with the given diameter, starting at the
        ' top-left and going clockwise, and the arcs are joined by straight edges.
        path.AddArc(bounds.X, bounds.Y, diameter, diameter, 180, 90)
        path.AddLine(bounds.X + radius, bounds.Y, bounds.Right - radius, bounds.Y)
        path.AddArc(bounds.Right - diameter, bounds.Y, diameter, diameter, 270, 90)
        path.AddLine(bounds.Right, bounds.Y + radius, bounds.Right, bounds.Bottom - radius)
        path.AddArc(bounds.Right - diameter, bounds.Bottom - diameter, diameter, diameter, 0, 90)
        path.AddLine(bounds.Right - radius, bounds.Bottom, bounds.X + radius, bounds.Bottom)
        path.AddArc(bounds.X, bounds.Bottom - diameter, diameter, diameter, 90, 90)
        path.AddLine(bounds.X, bounds.Bottom - radius, bounds.X, bounds.Y + radius)
        path.CloseFigure()

        Return path
    End Function

    Private Function DarkenColor(ByVal color As Color, ByVal factor As Double) As Color
        ' Each channel is scaled by the factor and alpha is kept, so a factor of 0.6 turns 200
        ' into 120.
        Dim r As Integer = CInt(color.R * factor)
        Dim g As Integer = CInt(color.G * factor)
        Dim b As Integer = CInt(color.B * factor)
        Return Color.FromArgb(CInt(color.A), r, g, b)
    End Function

    Private Function LightenColor(ByVal color As Color, ByVal factor As Double) As Color
        Dim r As Integer = CInt(color.R + (255 - color.R) * factor)
        Dim g As Integer = CInt(color.G + (255 - color.G) * factor)
        Dim b As Integer = CInt(color.B + (255 - color.B) * factor)
        Return Color.FromArgb(CInt(color.A), r, g, b)
    End Function

End Class
