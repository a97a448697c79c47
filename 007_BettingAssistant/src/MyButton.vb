''' <summary>
''' Button that paints itself. When FlatStyle is Flat, a background image is framed by a rounded
''' border. When imageNoBorder is set, a borderless image is drawn on the parent's colour. Otherwise
''' it draws a rounded fill with centred text, whose colour depends on the back/lay flags, highlight
''' and hover. The property setters repaint as soon as they are set. The mouse handlers keep the
''' hover flag that the text branch reads. The custom branches read Parent.BackColor, so the button
''' needs a parent before it paints.
''' </summary>
Public Class MyButton
	Inherits Button

	Private _useParentBackground As Boolean
	Private fixedForeColor_ As Color
	Private isBackButton_ As Boolean
	Private isLayButton_ As Boolean
	Private highlighted_ As Boolean
	Private mouseIsOver As Boolean

	Public imageNoBorder As Boolean

	Private Const WM_RBUTTONDOWN As Integer = &H204

	Public Property useParentBackground As Boolean
		Get
			Return _useParentBackground
		End Get
		Set(value As Boolean)
			_useParentBackground = value
			Me.Refresh()
		End Set
	End Property

	Public Property highlighted As Boolean
		Get
			Return highlighted_
		End Get
		Set(value As Boolean)
			highlighted_ = value
			Me.Refresh()
		End Set
	End Property

	Public Property fixedForeColor As Color
		Get
			Return fixedForeColor_
		End Get
		Set(value As Color)
			fixedForeColor_ = value
			Me.Refresh()
		End Set
	End Property

	Public Property isBackButton As Boolean
		Get
			Return isBackButton_
		End Get
		Set(value As Boolean)
			' Setting the same value returns early, so no repaint is forced.
			If isBackButton_ = value Then Exit Property
			isBackButton_ = value
			Me.Refresh()
		End Set
	End Property

	Public Property isLayButton As Boolean
		Get
			Return isLayButton_
		End Get
		Set(value As Boolean)
			If isLayButton_ = value Then Exit Property
			isLayButton_ = value
			Me.Refresh()
		End Set
	End Property

	Public Sub New()
		' Turning off Selectable stops the button from taking focus when clicked. UpdateStyles
		' applies this to the existing window.
		SetStyle(ControlStyles.Selectable, False)
		UpdateStyles()
	End Sub

	Private Sub MyButton_MouseEnter(sender As Object, e As EventArgs) Handles MyBase.MouseEnter
		mouseIsOver = True
	End Sub

	Private Sub MyButton_MouseLeave(sender As Object, e As EventArgs) Handles MyBase.MouseLeave
		mouseIsOver = False
	End Sub


	Private Sub MyButton_Paint(sender As Object, e As PaintEventArgs) Handles MyBase.Paint
		If Not IsNothing(Me.BackgroundImage) And Me.FlatStyle = FlatStyle.Flat Then
			Dim borderSize As Integer = Me.FlatAppearance.BorderSize
			Dim borderBrush As New SolidBrush(Me.FlatAppearance.BorderColor)
			Dim backBrush As New SolidBrush(Me.Parent.BackColor)

			' Inset by 1 px. With a 40x20 client area and a border of 2, bounds is 38x18 at (1,1) and
			' bounds2 is 35x15 at (3,3).
			Dim bounds As Rectangle = New Rectangle(Me.ClientRectangle.X + 1, Me.ClientRectangle.Y + 1, Me.ClientRectangle.Width - 2, Me.ClientRectangle.Height - 2)

			' Filling with the parent's colour first makes the corners outside the rounded shape
			' blend with the parent.
			e.Graphics.FillRectangle(backBrush, e.ClipRectangle)
			e.Graphics.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
			e.Graphics.CompositingQuality = Drawing2D.CompositingQuality.HighQuality

			' The inset area is filled with the border colour and the image is then drawn over a
			' smaller rectangle. This leaves a ring of border colour borderSize pixels wide.
			drawFilledRoundedRectangle(e.Graphics, bounds, 10, borderBrush)

			Dim bounds2 As New Rectangle(bounds.X + borderSize, bounds.Y + borderSize, bounds.Width - borderSize * 2 + 1, bounds.Height - borderSize * 2 + 1)

			e.Graphics.DrawImage(Me.BackgroundImage, bounds2)
			borderBrush.Dispose()
			backBrush.Dispose()
		ElseIf Not IsNothing(Me.Image) And Not imageNoBorder Then
		ElseIf imageNoBorder Then
			Using parentBrush As New SolidBrush(Me.Parent.BackColor)
				e.Graphics.FillRectangle(parentBrush, e.ClipRectangle)
			End Using
			If Not IsNothing(Me.Image) Then
				' For a 40x20 client area, the image is 36x16 at (2,2).
				Dim imageBounds As New Rectangle(Me.ClientRectangle.X + 2, Me.ClientRectangle.Y + 2, Me.ClientRectangle.Width - 4, Me.ClientRectangle.Height - 4)
				e.Graphics.DrawImage(Me.Image, imageBounds)
			End If
		Else
			e.Graphics.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
			e.Graphics.CompositingQuality = Drawing2D.CompositingQuality.HighQuality
			Using parentBrush As New SolidBrush(Me.Parent.BackColor)
				e.Graphics.FillRectangle(parentBrush, e.ClipRectangle)
			End Using
			Dim bounds As Rectangle = Me.ClientRectangle
			' Right and Bottom lie one pixel past the last visible column and row. The 1-pixel
			' reduction keeps the outline on those edges from being cut off.
			Dim textBounds As New Rectangle(bounds.X, bounds.Y, bounds.Width - 1, bounds.Height - 1)
			Dim textBounds2 As New Rectangle(textBounds.X + 2, textBounds.Y + 2, textBounds.Width - 3, textBounds.Height - 3)
			Dim sf As New StringFormat

			' Only the first two parts of the split text are drawn below. Text with no line feed
			' is drawn in the full client area.
			Dim textArray() As String = Split(Me.Text, vbLf, -1, CompareMethod.Binary)
			sf.Alignment = StringAlignment.Center
			sf.LineAlignment = StringAlignment.Center
			Dim bgColor As Color = BackColor
			' Later assignments override earlier ones. The lay colour beats the back colour, which
			' beats the parent colour, which beats BackColor.
			If _useParentBackground Then bgColor = Me.Parent.BackColor
			If isBackButton Then bgColor = My.Settings.backOddsColor
			If isLayButton Then bgColor = My.Settings.layOddsColor
			' A fill equal to the parent's colour is darkened by 10% so the button still stands
			' out; for example, a channel of 200 becomes 180.
			If bgColor = Me.Parent.BackColor Then bgColor = DarkenColor2(bgColor, 0.9)
			If highlighted_ Then bgColor = darkenColor(bgColor)
			' Highlight and hover each subtract 50 per channel, so a highlighted button under the
			' mouse can be up to 100 darker.
			If mouseIsOver Then bgColor = darkenColor(bgColor)
			Dim backBrush As New SolidBrush(bgColor)
			drawFilledRoundedRectangle(e.Graphics, textBounds, 10, backBrush)
			backBrush.Dispose()
			Dim foreBrush As SolidBrush
			' An unset fixedForeColor is Color.Empty, so in that case the text colour is chosen
			' automatically.
			If Not fixedForeColor_.IsEmpty Then
				foreBrush = New SolidBrush(fixedForeColor_)
			Else
				' Black or white text is swapped for whichever of the two contrasts with the final
				' fill: white when its brightness is below 0.5, black otherwise. Any other
				' ForeColor is kept as it is.
				If ForeColor = Color.Black Then
					If bgColor.GetBrightness < 0.5 Then
						foreBrush = New SolidBrush(Color.White)
					Else
						foreBrush = New SolidBrush(Color.Black)
					End If
				ElseIf ForeColor = Color.White Then
					If bgColor.GetBrightness < 0.5 Then
						foreBrush = New SolidBrush(Color.White)
					Else
						foreBrush = New SolidBrush(Color.Black)
					End If
				Else
					foreBrush = New SolidBrush(ForeColor)
				End If
			End If
			If My.Settings.drawButtonBorders Then
				' White text gives a (205,205,205) outline, while black text stays black.
				Dim col As Color = darkenColor(foreBrush.Color)
				Using approxBorderPen As New Pen(col, 1)
					drawRoundedRectangle(e.Graphics, textBounds, 10, approxBorderPen)
				End Using
			End If

			If textArray.Length = 1 Then
				e.Graphics.DrawString(Me.Text, Me.Font, foreBrush, bounds, sf)
			Else
				' Each row is (Height - 4) / 2 pixels, with .5 rounded to even. A height of 25
				' gives 10-pixel rows at Y+2 and Y+12.
				Dim bounds1 As Rectangle = New Rectangle(bounds.X, bounds.Y + 2, bounds.Width, (bounds.Height - 4) / 2)
				Dim bounds2 As Rectangle = New Rectangle(bounds.X, bounds1.Bottom, bounds.Width, (bounds.Height - 4) / 2)
				e.Graphics.DrawString(textArray(0), Me.Font, foreBrush, bounds1, sf)
				e.Graphics.DrawString(textArray(1), Me.Font, foreBrush, bounds2, sf)
			End If
			foreBrush.Dispose()
			sf.Dispose()
		End If
	End Sub

	''' <summary>
	''' cornerRadius is used as the size of each arc's bounding square, so 10 gives corners of
	''' radius 5. GraphicsPath joins the four arcs with straight lines, and those lines form the
	''' sides.
	''' </summary>
	Private Sub drawFilledRoundedRectangle(g As Graphics, rect As Rectangle, cornerRadius As Integer, backBrush As SolidBrush)
		Using path As New Drawing2D.GraphicsPath()
			path.AddArc(rect.X, rect.Y, cornerRadius, cornerRadius, 180, 90)
			path.AddArc(rect.Right - cornerRadius, rect.Y, cornerRadius, cornerRadius, 270, 90)
			path.AddArc(rect.Right - cornerRadius, rect.Bottom - cornerRadius, cornerRadius, cornerRadius, 0, 90)
			path.AddArc(rect.X, rect.Bottom - cornerRadius, cornerRadius, cornerRadius, 90, 90)
			path.CloseFigure()
			g.FillPath(backBrush, path)
		End Using
	End Sub

	Private Sub drawRoundedRectangle(g As Graphics, rect As Rectangle, cornerRadius As Integer, pen As Pen)
		Using path As New Drawing2D.GraphicsPath()
			path.AddArc(rect.X, rect.Y, cornerRadius, cornerRadius, 180, 90)
			path.AddArc(rect.Right - cornerRadius, rect.Y, cornerRadius, cornerRadius, 270, 90)
			path.AddArc(rect.Right - cornerRadius, rect.Bottom - cornerRadius, cornerRadius, cornerRadius, 0, 90)
			path.AddArc(rect.X, rect.Bottom - cornerRadius, cornerRadius, cornerRadius, 90, 90)
			path.CloseFigure()
			g.DrawPath(pen, path)
		End Using
	End Sub

	Private Function darkenColor(col As Color) As Color
		Dim red As Byte = col.R
		Dim green As Byte = col.G
		Dim blue As Byte = col.B
		' Channels below 50 are left unchanged, so (30,120,200) becomes (30,70,150). The
		' three-argument FromArgb returns an opaque colour.
		If red >= 50 Then red = CByte(red - 50)
		If green >= 50 Then green = CByte(green - 50)
		If blue >= 50 Then blue = CByte(blue - 50)
		Return Color.FromArgb(red, green, blue)
	End Function

	Private Function DarkenColor2(ByVal baseColor As Color, ByVal factor As Double) As Color
		' Each channel is scaled and rounded while alpha is kept, so 255 becomes 230 at 0.9. A
		' product above 255 would make FromArgb throw.
		Dim r = CType(baseColor.R * factor, Integer)
		Dim g = CType(baseColor.G * factor, Integer)
		Dim b = CType(baseColor.B * factor, Integer)
		Return Color.FromArgb(baseColor.A, r, g, b)
	End Function
End Class
