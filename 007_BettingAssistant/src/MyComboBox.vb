''' <summary>
''' Combo box that draws itself. OnPaint fills the background, writes the text and draws a downward
''' chevron, and DrawItem paints the list entries. Mouse-wheel and key-down messages are dropped,
''' and closing the list hands focus back to the parent.
''' </summary>
Public Class MyComboBox
	Inherits ComboBox

	Public Sub New()
		SetStyle(ControlStyles.Selectable, False)
		SetStyle(ControlStyles.OptimizedDoubleBuffer, True)
		SetStyle(ControlStyles.UserPaint, True)
		SetStyle(ControlStyles.AllPaintingInWmPaint, True)
		UpdateStyles()
		DrawMode = DrawMode.OwnerDrawFixed
	End Sub

	Protected Overrides Sub WndProc(ByRef m As Message)
		' &H20A is WM_MOUSEWHEEL and &H100 is WM_KEYDOWN; every other message goes to the base
		' handler.
		If m.Msg <> &H20A And m.Msg <> &H100 Then
			MyBase.WndProc(m)
		End If
	End Sub

	Protected Overrides Sub OnPaint(e As PaintEventArgs)
		Dim textBrush As New SolidBrush(ForeColor)
		Dim backBrush As New SolidBrush(BackColor)
		Dim pen As New Pen(ForeColor)
		Dim stringFormat As New StringFormat
		stringFormat.LineAlignment = StringAlignment.Center
		e.Graphics.FillRectangle(backBrush, Me.ClientRectangle)
		e.Graphics.DrawString(Me.Text, Me.Font, textBrush, Me.ClientRectangle, stringFormat)
		e.Graphics.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
		' For a 100x21 client area, the strokes run from (85,8.5) and (95,8.5) down to (90,14).
		Dim x1 As Single = CSng(Me.ClientRectangle.Right - 15)
		Dim y1 As Single = CSng(Me.ClientRectangle.Top + Me.ClientRectangle.Height / 2 - 2)
		Dim x2 As Single = CSng(Me.ClientRectangle.Right - 10)
		Dim y2 As Single = CSng(Me.ClientRectangle.Bottom - 7)
		e.Graphics.DrawLine(pen, x1, y1, x2, y2)
		x1 = CSng(Me.ClientRectangle.Right - 5)
		e.Graphics.DrawLine(pen, x1, y1, x2, y2)
		textBrush.Dispose()
		backBrush.Dispose()
		pen.Dispose()
		stringFormat.Dispose()
	End Sub

	Private Sub MyComboBox_DrawItem(sender As Object, e As DrawItemEventArgs) Handles MyBase.DrawItem
		Dim textBrush As New SolidBrush(ForeColor)
		e.DrawBackground()
		' Index is -1 when there is no item, so only the background and focus rectangle are drawn.
		If e.Index >= 0 Then
			e.Graphics.DrawString(Items(e.Index).ToString(), e.Font, textBrush, e.Bounds, StringFormat.GenericDefault)
		End If
		e.DrawFocusRectangle()
		textBrush.Dispose()
	End Sub

	Private Sub MyComboBox_DropDownClosed(sender As Object, e As EventArgs) Handles MyBase.DropDownClosed
		Parent.Focus()
	End Sub
End Class
