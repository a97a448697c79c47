' Draws a text box with a rounded, anti-aliased border by hosting a borderless TextBox inside a
' user control and painting the frame itself. Text and TextChanged are passed between the inner
' box and this control, so callers can use MyTextBox like an ordinary text box. Each paint picks
' the fill, border and text colours from the parent's background, and CornerRadius feeds
' RoundedRect, which shapes both the fill and the border.
Imports System.ComponentModel
Imports System.Drawing.Drawing2D

Public Class MyTextBox
    Inherits UserControl
    ''' <summary>
    ''' The hosted editor is public, so callers can reach its members directly; OnPaint overwrites
    ''' its BackColor and ForeColor on every paint.
    ''' </summary>
    Public innerTextBox As TextBox
    Public Sub New()
        DoubleBuffered = True
        BackColor = SystemColors.Window
        innerTextBox = New TextBox With {
            .BorderStyle = BorderStyle.None
        }
        ' The size set here comes from the default control size, and OnResize recomputes it once
        ' Size is set below.
        innerTextBox.Location = New Point(5, 5)
        innerTextBox.Width = Me.Width - 20
        innerTextBox.Height = Me.Height - 10
        AddHandler innerTextBox.TextChanged, AddressOf innerTextBox_TextChanged
        Me.Controls.Add(innerTextBox)
        Me.Size = New Size(150, innerTextBox.Height + 20)
    End Sub
    <Category("Appearance")>
    <Description("Radius for the rounded border")>
    Public Property CornerRadius As Integer
        Get
            Return _cornerRadius
        End Get
        Set(value As Integer)
            _cornerRadius = value
            Invalidate() ' Redraw the control with the new corner radius
        End Set
    End Property
    Private Sub innerTextBox_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Raises each edit in the inner box as this control's own TextChanged, so handlers
        ' attached to MyTextBox see typing.
        OnTextChanged(e)
    End Sub
    Public Overrides Property Text As String
        Get
            Return innerTextBox.Text
        End Get
        Set(ByVal Value As String)
            innerTextBox.Text = Value
        End Set
    End Property
    Protected Overrides Sub OnResize(ByVal e As System.EventArgs)
        MyBase.OnResize(e)
        ' The 20 and 10 pixel paddings are multiplied by the main form's MyScale before they are
        ' subtracted.
        innerTextBox.Width = Me.Width - 20 * Module1.MainForm.MyScale.Width
        innerTextBox.Height = Me.Height - 10 * Module1.MainForm.MyScale.Height
        Invalidate()
    End Sub
    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        MyBase.OnPaint(e)
        ' Colours come from the parent on each paint: a dark parent is lightened 5% toward white
        ' and a light one is darkened to 95%, so 240,240,240 becomes 228,228,228.
        Dim backgroundColor As Color = If(Me.Parent IsNot Nothing, Me.Parent.BackColor, Me.BackColor)
        If backgroundColor.GetBrightness() < 0.5 Then
            backgroundColor = LightenColor(backgroundColor, 0.05)
        Else
            backgroundColor = DarkenColor(backgroundColor, 0.95)
        End If
        innerTextBox.BackColor = backgroundColor
        Me.BackColor = backgroundColor
        e.Graphics.SmoothingMode = SmoothingMode.AntiAlias
        e.Graphics.CompositingQuality = CompositingQuality.HighQuality
        Dim borderColor As Color
        ' The border contrasts with the adjusted fill: 228 times 0.8 is 182.4, stored as 182, and
        ' a dark fill of 41 gives 41 + 214*0.2 = 83.8, stored as 84. Text is white on dark fills
        ' and black on light ones.
        If backgroundColor.GetBrightness() < 0.5 Then
            borderColor = LightenColor(backgroundColor, 0.2)
            innerTextBox.ForeColor = Color.White
        Else
            borderColor = DarkenColor(backgroundColor, 0.8)
            innerTextBox.ForeColor = Color.Black
        End If
        ' Width and height are reduced by one so that the right and bottom strokes stay inside the
        ' client area.
        Dim bounds As New Rectangle(0, 0, Me.ClientRectangle.Width - 1, Me.ClientRectangle.Height - 1)
        Using path As GraphicsPath = RoundedRect(bounds, _cornerRadius)
        Using brush As New SolidBrush(backgroundColor)
            e.Graphics.FillPath(brush, path)
        End Using
        Using pen As New Pen(borderColor, 1.0F)
            e.Graphics.DrawPath(pen, path)
        End Using
        End Using
    End Sub
    Private _cornerRadius As Integer = 5
    ''' <summary>
    ''' Builds a closed outline clockwise from the top-left corner, with quarter arcs of diameter
    ''' 2*radius joined by straight edges; a radius of 0 gives a plain rectangle.
    ''' </summary>
    Private Function RoundedRect(ByVal bounds As Rectangle, ByVal radius As Integer) As GraphicsPath
        Dim diameter As Integer = radius * 2
        Dim path As GraphicsPath = New GraphicsPath()
        If radius = 0 Then
            path.AddRectangle(bounds)
            Return path
        End If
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
    Private Function DarkenColor(ByVal baseColor As Color, ByVal factor As Double) As Color
        ' Scales each channel toward black by factor and keeps alpha; each Double result is
        ' rounded to Integer on assignment.
        Dim r As Integer = baseColor.R * factor
        Dim g As Integer = baseColor.G * factor
        Dim b As Integer = baseColor.B * factor
        Return Color.FromArgb(baseColor.A, r, g, b)
    End Function
    Private Function LightenColor(ByVal baseColor As Color, ByVal factor As Double) As Color
        ' Moves each channel toward 255 by the fraction factor and keeps alpha.
        Dim r As Integer = baseColor.R + (255 - baseColor.R) * factor
        Dim g As Integer = baseColor.G + (255 - baseColor.G) * factor
        Dim b As Integer = baseColor.B + (255 - baseColor.B) * factor
        Return Color.FromArgb(baseColor.A, r, g, b)
    End Function
End Class
