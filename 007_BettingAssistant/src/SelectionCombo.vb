''' <summary>
''' Runner picker of the selection chart: a list of items (each with a selecName) and the index
''' of the one chosen, -1 for none. It shows the chosen name; a click drops down the list.
''' </summary>
Public Class SelectionCombo
    Inherits UserControl

    Public items As New ArrayList
    Private selectedIndex_ As Integer = -1
    Private itemMenu As New ContextMenuStrip

    Public Event SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs)

    ''' <summary>
    ''' Setting a different index raises SelectedIndexChanged.
    ''' </summary>
    Public Property SelectedIndex As Integer
        Get
            Return selectedIndex_
        End Get
        Set(value As Integer)
            If selectedIndex_ <> value Then
                selectedIndex_ = value
                Invalidate()
                RaiseEvent SelectedIndexChanged(Me, EventArgs.Empty)
            End If
        End Set
    End Property

    Protected Overrides Sub OnPaint(e As PaintEventArgs)
        MyBase.OnPaint(e)
        If selectedIndex_ < 0 Or selectedIndex_ > items.Count - 1 Then Exit Sub
        Dim fmt As New StringFormat With {.LineAlignment = StringAlignment.Center, .Trimming = StringTrimming.EllipsisCharacter}
        Using br As New SolidBrush(ForeColor)
            e.Graphics.DrawString(CType(items(selectedIndex_), SelectionComboItem).selecName, Font, br, ClientRectangle, fmt)
        End Using
    End Sub

    Protected Overrides Sub OnClick(e As EventArgs)
        MyBase.OnClick(e)
        itemMenu.Items.Clear()
        For i = 0 To items.Count - 1
            Dim itm As New ToolStripMenuItem(CType(items(i), SelectionComboItem).selecName) With {.Tag = i, .Checked = (i = selectedIndex_)}
            AddHandler itm.Click, Sub(s, a) SelectedIndex = CInt(CType(s, ToolStripMenuItem).Tag)
            itemMenu.Items.Add(itm)
        Next
        itemMenu.Show(Me, New Point(0, Height))
    End Sub
End Class
