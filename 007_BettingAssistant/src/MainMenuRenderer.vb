' Paints a MenuStrip's items in the strip's own colors. Item backgrounds use the menu's BackColor,
' lightened while an item is selected, and text and submenu arrows use its ForeColor. Everything
' else falls through to the professional renderer.
Imports System.Drawing
Imports System.Windows.Forms
Imports System.Drawing.Drawing2D

Public Class MainMenuRenderer
    Inherits ToolStripProfessionalRenderer

    ''' <summary>
    ''' Must be assigned before the renderer draws anything, since every override reads its colors
    ''' from this menu.
    ''' </summary>
    Public mainMenu As MenuStrip

    Private Function lightenColor(col As Color) As Color
        Const fHover As Single = 0.8
        'http://msdn.microsoft.com/en-us/library/system.windows.forms.controlpaint.light.aspx
        Return ControlPaint.Light(col, fHover)
    End Function

    Protected Overrides Sub OnRenderMenuItemBackground(e As ToolStripItemRenderEventArgs)
        ' The rectangle is in item-local coordinates, so the fill covers exactly the item's own
        ' bounds.
        Dim rc As System.Drawing.Rectangle = New Rectangle(Point.Empty, e.Item.Size)
        If e.Item.Selected Then
            Using br As New SolidBrush(lightenColor(mainMenu.BackColor))
                e.Graphics.FillRectangle(br, rc)
            End Using
        Else
            Using br As New SolidBrush(mainMenu.BackColor)
                e.Graphics.FillRectangle(br, rc)
            End Using
        End If
    End Sub

    Protected Overrides Sub OnRenderItemText(e As ToolStripItemTextRenderEventArgs)
        e.TextColor = mainMenu.ForeColor 'http://msdn.microsoft.com/en-us/library/system.windows.forms.toolstripitemtextrenderererventargs.textcolor.aspx
        MyBase.OnRenderItemText(e)
    End Sub

    Protected Overrides Sub OnRenderArrow(e As ToolStripArrowRenderEventArgs)
        e.ArrowColor = mainMenu.ForeColor
        MyBase.OnRenderArrow(e)
    End Sub
End Class
