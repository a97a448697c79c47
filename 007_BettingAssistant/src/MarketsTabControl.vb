''' <summary>
''' Tab control of the main form; each page is a market (betfairTabPage).
''' </summary>
Public Class MarketsTabControl
    Inherits TabControl

    Public Sub setSelectedTab(ByVal tp As TabPage)
        SelectedTab = tp
    End Sub

    ''' <summary>
    ''' Repaints the control from any thread.
    ''' </summary>
    Public Sub refreshFromThread()
        If InvokeRequired Then
            Invoke(New MethodInvoker(AddressOf Refresh))
        Else
            Refresh()
        End If
    End Sub

    ''' <summary>
    ''' A right click on a tab opens the context menu of its page; a Close on it has taken the
    ''' page out by the time the menu returns, so no other tab is looked at.
    ''' </summary>
    Protected Overrides Sub OnMouseUp(ByVal e As MouseEventArgs)
        MyBase.OnMouseUp(e)
        If e.Button <> MouseButtons.Right Then Return
        For i As Integer = 0 To TabCount - 1
            If GetTabRect(i).Contains(e.Location) AndAlso Not IsNothing(TabPages(i).ContextMenu) Then
                TabPages(i).ContextMenu.Show(Me, e.Location)
                Return
            End If
        Next
    End Sub

    ''' <summary>
    ''' The main form draws no tabs of its own (its DrawMode is OwnerDrawFixed): each tab shows its
    ''' page's caption, the selected one in bold.
    ''' </summary>
    Protected Overrides Sub OnDrawItem(ByVal e As DrawItemEventArgs)
        MyBase.OnDrawItem(e)
        If e.Index < 0 OrElse e.Index >= TabCount Then Return
        Using f As New Font(Font, If(e.Index = SelectedIndex, FontStyle.Bold, FontStyle.Regular))
            TextRenderer.DrawText(e.Graphics, TabPages(e.Index).Text, f, e.Bounds, ForeColor, TextFormatFlags.VerticalCenter Or TextFormatFlags.HorizontalCenter Or TextFormatFlags.EndEllipsis)
        End Using
    End Sub
End Class
