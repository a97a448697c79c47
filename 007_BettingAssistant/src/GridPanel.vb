' Hosts a vertical stack of StandardGridPanel controls inside mainPanel and scrolls them by hand
' with its own scroll bars instead of AutoScroll. Adding or removing a grid, resizing and
' scrolling all lead to resizeScrollBars. It recomputes the ranges from each grid's h value, then
' calls setVerticalPositions to set every Top from the vertical Value. Horizontal scrolling shifts
' every Left by the same amount. Layout and the gridAddedOrRemoved event run only when the owning
' tab page has no parentTabPage. Every child of mainPanel is cast to StandardGridPanel, so nothing
' else may be added to it.
Imports System.Runtime.InteropServices
Imports Microsoft.Web.WebView2.Core
Public Class GridPanel
    Inherits System.Windows.Forms.Panel
    Private tb As betfairTabPage

    Public WithEvents mainPanel As System.Windows.Forms.Panel
    Private WithEvents vScrlBar As MyVScrollBar
    Private WithEvents hScrlBar As MyHScrollBar
    Public Event gridAddedOrRemoved(ByVal gridCount As Integer)

    ''' <summary>
    ''' Windows message that turns a window's repainting off (wParam False) or back on (True); used
    ''' by SuspendDrawing and ResumeDrawing.
    ''' </summary>
    Private Const WM_SETREDRAW As Integer = 11

    <DllImport("user32.dll", EntryPoint:="SendMessage", CharSet:=CharSet.Auto, SetLastError:=True)> _
    Private Shared Function SendMessage(ByVal hWnd As IntPtr, ByVal wMsg As Int32, ByVal wParam As Boolean, ByVal lParam As Int32) As Int32
    End Function

    Public Sub SuspendDrawing(ByVal parent As Control)
        SendMessage(parent.Handle, WM_SETREDRAW, False, 0)
    End Sub

    Public Sub ResumeDrawing(ByVal parent As Control)
        SendMessage(parent.Handle, WM_SETREDRAW, True, 0)
        ' Refresh is needed because turning redraw back on does not by itself repaint what changed
        ' while drawing was off.
        parent.Refresh()
    End Sub
    Public Sub New(ByVal tb_ As betfairTabPage)
        MyBase.New()
        mainPanel = New System.Windows.Forms.Panel
        vScrlBar = New MyVScrollBar
        hScrlBar = New MyHScrollBar
        tb = tb_
        Me.Dock = DockStyle.Fill
        Me.AutoScroll = False
        mainPanel.Dock = DockStyle.Fill
        mainPanel.AutoScroll = False
        vScrlBar.SmallChange = 1
        vScrlBar.LargeChange = Me.Height
        ' Scroll bar thickness comes from settings scaled by MainForm.MyScale, so it follows
        ' display scaling.
        vScrlBar.Width = My.Settings.scrollBarWidth * MainForm.MyScale.Width
        vScrlBar.TrackColor = My.Settings.gridInterfaceBackColor
        vScrlBar.Dock = DockStyle.Right
        hScrlBar.Dock = DockStyle.Bottom
        hScrlBar.SmallChange = 1
        hScrlBar.LargeChange = 30
        hScrlBar.Height = My.Settings.scrollBarWidth * MainForm.MyScale.Height
        hScrlBar.Minimum = 0
        hScrlBar.TrackColor = My.Settings.gridInterfaceBackColor
        Me.Controls.Add(vScrlBar)
        Me.Controls.Add(hScrlBar)
        Me.Controls.Add(mainPanel)
    End Sub

    Protected Overrides Sub [Select](ByVal directed As Boolean, ByVal forward As Boolean)
    End Sub

    Public ReadOnly Property rowCount As Integer
        Get
            Return mainPanel.Controls.Count
        End Get
    End Property
    ''' <summary>
    ''' Sets the height of the grid at idx, but resizeScrollBars then reapplies every grid's own h
    ''' value before recomputing ranges and positions.
    ''' </summary>
    Public Sub setGridHeight(ByVal idx As Integer, ByVal h As Integer)
        mainPanel.Controls(idx).Height = h
        resizeScrollBars()
    End Sub

    ''' <summary>
    ''' Any exception from adding is swallowed; layout, cell refresh and the count event happen in
    ''' mainPanel_ControlAdded.
    ''' </summary>
    Public Sub addGrid(ByVal grid As StandardGridPanel)
        Try
            mainPanel.Controls.Add(grid)
        Catch ex As Exception
        End Try
    End Sub

    Public Function getGridControl(ByVal idx As Integer) As Control
        Return mainPanel.Controls(idx)
    End Function

    Public Sub removeGridControl(ByVal ctrl As Control)
        mainPanel.Controls.Remove(ctrl)
    End Sub
    ''' <summary>
    ''' Runs for each grid added: the new grid is parked at 0,0, every grid's cells are refreshed,
    ''' and resizeScrollBars restacks all grids before listeners get the new count.
    ''' </summary>
    Private Sub mainPanel_ControlAdded(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ControlEventArgs) Handles mainPanel.ControlAdded
        If IsNothing(tb.parentTabPage) Then
            e.Control.Left = 0 'tidy up layout of grid controls added to groups
            e.Control.Top = 0
            For i As Integer = 0 To mainPanel.Controls.Count - 1
                DirectCast(mainPanel.Controls(i), StandardGridPanel).grid.refreshCells(Nothing)
            Next
            resizeScrollBars()
            RaiseEvent gridAddedOrRemoved(mainPanel.Controls.Count)
        End If
    End Sub

    ''' <summary>
    ''' Example: three grids with h 100 give 303, since each adds a 1-pixel gap. Adding a 20-pixel
    ''' horizontal bar gives 323, and a 250-pixel mainPanel leaves 73 of overflow. Maximum = 73 +
    ''' Height - 1 with LargeChange = Height, so Value can reach exactly 73.
    ''' </summary>
    Private Sub resizeScrollBars()
        Try
            Dim i As Integer
            Dim totalHeight As Integer = 0

            If mainPanel.Controls.Count > 0 Then
                For i = 0 To mainPanel.Controls.Count - 1
                    mainPanel.Controls(i).Height = DirectCast(mainPanel.Controls(i), StandardGridPanel).h
                    totalHeight += mainPanel.Controls(i).Height + 1
                Next
                ' Skipped when the grids add up to no real height, e.g. a single grid with h 0.
                If totalHeight > 1 Then
                    totalHeight += hScrlBar.Height
                    totalHeight -= mainPanel.Height
                    If totalHeight < 0 Then
                        totalHeight = 0
                    End If
                    vScrlBar.Maximum = totalHeight + (Me.Height - 1)
                    vScrlBar.LargeChange = Me.Height
                    vScrlBar.Visible = totalHeight > 0
                    ' Horizontal overflow is measured from the first grid's width only, plus the
                    ' room the vertical bar takes.
                    Dim w As Integer = DirectCast(mainPanel.Controls(0), StandardGridPanel).getWidth - mainPanel.Width
                    w += vScrlBar.Width
                    If w < 0 Then
                        w = 0
                    End If
                    ' Adding LargeChange - 1 makes w the largest Value the user can scroll to.
                    hScrlBar.Maximum = w + (hScrlBar.LargeChange - 1)
                    hScrlBar.Visible = w > 0
                    ' When a bar disappears while scrolled, its Value goes back to 0 so no grid
                    ' stays shifted out of sight.
                    If Not hScrlBar.Visible And hScrlBar.Value > 0 Then
                        hScrlBar.Value = 0
                        For i = 0 To mainPanel.Controls.Count - 1
                            mainPanel.Controls(i).Left = 0 - hScrlBar.Value
                        Next
                    End If
                    If Not vScrlBar.Visible And vScrlBar.Value > 0 Then
                        vScrlBar.Value = 0
                    End If
                    setVerticalPositions()
                End If
            End If
        Catch ex As Exception
            logDiagnostic(tb, ex.ToString, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Mirrors mainPanel_ControlAdded after a removal; the Top values set here are set again by
    ''' setVerticalPositions inside resizeScrollBars.
    ''' </summary>
    Private Sub mainPanel_ControlRemoved(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ControlEventArgs) Handles mainPanel.ControlRemoved
        If IsNothing(tb.parentTabPage) Then
            Dim i As Integer
            mainPanel.VerticalScroll.Value = 0
            If mainPanel.Controls.Count > 0 Then
                mainPanel.Controls(0).Top = 0
                If mainPanel.Controls.Count > 1 Then
                    For i = 1 To mainPanel.Controls.Count - 1
                        mainPanel.Controls(i).Top = mainPanel.Controls(i - 1).Bottom + 1
                    Next
                End If
            End If
            For i = 0 To mainPanel.Controls.Count - 1
                DirectCast(mainPanel.Controls(i), StandardGridPanel).grid.refreshCells(Nothing)
            Next
            resizeScrollBars()
            RaiseEvent gridAddedOrRemoved(mainPanel.Controls.Count) 'safer to fire event here as this event also triggered externally
        End If
    End Sub

    ''' <summary>
    ''' Always removes the first child; each removal raises ControlRemoved, so the removal handler
    ''' runs once per grid.
    ''' </summary>
    Public Sub removeAllGrids()
        While mainPanel.Controls.Count > 0
            Dim grid As Object = mainPanel.Controls.Item(0)
            mainPanel.Controls.Remove(grid)
        End While
    End Sub

    Private Sub hScrlBar_Scroll(ByVal sender As Object, ByVal e As System.Windows.Forms.ScrollEventArgs) Handles hScrlBar.Scroll
        setHorizontalPositions()
    End Sub

    ''' <summary>
    ''' Every grid gets the same Left, minus the Value, so the grids stay aligned while scrolling
    ''' sideways.
    ''' </summary>
    Private Sub setHorizontalPositions()
        With mainPanel
            Dim i As Integer
            For i = 0 To mainPanel.Controls.Count - 1
                mainPanel.Controls(i).Left = 0 - hScrlBar.Value
            Next
        End With
    End Sub

    Private Sub vScrlBar_Scroll(ByVal sender As Object, ByVal e As System.Windows.Forms.ScrollEventArgs) Handles vScrlBar.Scroll
        setVerticalPositions()
    End Sub

    ''' <summary>
    ''' Restacks grids top to bottom with 1-pixel gaps, offset by the vertical Value. Redraw is
    ''' suspended during the moves unless a coupon is loading, so the panel repaints once rather
    ''' than once per grid.
    ''' </summary>
    Private Sub setVerticalPositions()
        With mainPanel
            Dim i As Integer
            Dim y As Integer = 0
            If Not tb.couponIsLoading Then SuspendDrawing(Me)
            For i = 0 To mainPanel.Controls.Count - 1
                mainPanel.Controls(i).Top = y - vScrlBar.Value
                y += mainPanel.Controls(i).Height + 1
            Next
            If Not tb.couponIsLoading Then ResumeDrawing(Me)
        End With
    End Sub

    ''' <summary>
    ''' True only when the whole grid lies between 0 and Me.Height. With two grids of height 100 and
    ''' Value 50, grid 1 spans 51 to 151, so it is not in view when Height is 150.
    ''' </summary>
    Private Function gridInView(ByVal index As Integer) As Boolean
        Dim y As Integer = 0
        If index > 0 Then
            For i = 0 To index - 1
                y += mainPanel.Controls(i).Height + 1
            Next
        End If
        y -= vScrlBar.Value
        Dim z As Integer = y + mainPanel.Controls(index).Height
        Return y >= 0 And z <= Me.Height
    End Function

    ''' <summary>
    ''' Scrolls so the grid's top lands at the top of the view; a Value outside the bar's range
    ''' throws ArgumentOutOfRangeException, which is swallowed here.
    ''' </summary>
    Public Sub scrollGridIntoView(ByVal index As Integer)
        Try
            If Not gridInView(index) Then
                Dim y As Integer = 0
                If index > 0 Then
                    For i = 0 To index - 1
                        y += mainPanel.Controls(i).Height + 1
                    Next
                End If
                vScrlBar.Value = y
                setVerticalPositions()
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Scrolls only as far as needed to show one cell. Cell coordinates are relative to the inner
    ''' grid, so the panel's extra height over the inner grid and the heights of the grids above are
    ''' added first.
    ''' </summary>
    Public Sub scrollGridRowIntoView(ByVal index As Integer, ByVal row As Integer, ByVal col As Integer)
        Try
            Dim c As Rectangle
            Dim grid As StandardGridPanel = mainPanel.Controls.Item(index)
            c = grid.grid.GetCellDisplayRectangle(col, row, True)
            Dim headerHeight As Integer = grid.Height - grid.grid.Height
            Dim yy As Integer = 0
            For i = 0 To index - 1
                yy += mainPanel.Controls(i).Height + 1
            Next
            ' Cell below the visible area: align its bottom with the bottom edge of mainPanel.
            If c.Bottom + headerHeight + yy > vScrlBar.Value + mainPanel.Height Then
                vScrlBar.Value = c.Bottom + headerHeight + yy - mainPanel.Height
            End If
            If c.Top + headerHeight + yy < vScrlBar.Value Then
                vScrlBar.Value = c.Top + headerHeight + yy
            End If

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Moves down one page of mainPanel height and returns the index of the first grid fully in
    ''' view afterwards, or 0 if none is.
    ''' </summary>
    Public Function getNextGridNotInView() As Integer
        vScrlBar.Value += mainPanel.Height
        setVerticalPositions()
        If mainPanel.Controls.Count > 0 Then
            For i = 0 To mainPanel.Controls.Count - 1
                If gridInView(i) Then
                    Return i
                End If
            Next
        End If
        Return 0
    End Function

    Public Function getPrevGridNotInView() As Integer
        ' Same as getNextGridNotInView but one page up, clamped at 0.
        If vScrlBar.Value - mainPanel.Height < 0 Then
            vScrlBar.Value = 0
        Else
            vScrlBar.Value -= mainPanel.Height
        End If
        setVerticalPositions()
        If mainPanel.Controls.Count > 0 Then
            For i = 0 To mainPanel.Controls.Count - 1
                If gridInView(i) Then
                    Return i
                End If
            Next
        End If
        Return 0
    End Function

    ''' <summary>
    ''' Wheel scrolling prefers the vertical bar and uses the horizontal one only when no vertical
    ''' bar is shown.
    ''' </summary>
    Private Sub GridPanel_MouseWheel(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseWheel
        If My.Settings.mouseWheelScrollsGrid Then
            If vScrlBar.Visible Then
                Dim maxValue As Integer
                Dim v As Integer = vScrlBar.Value
                ' Delta is positive for wheel-up, so subtracting it scrolls toward the top; one
                ' standard notch of 120 moves 120 pixels.
                v += 0 - e.Delta
                If v < vScrlBar.Minimum Then
                    v = vScrlBar.Minimum
                End If
                maxValue = vScrlBar.Maximum - (vScrlBar.LargeChange - 1)
                If v > maxValue Then
                    v = maxValue
                End If
                vScrlBar.Value = v
                setVerticalPositions()
            ElseIf hScrlBar.Visible Then
                Dim maxValue As Integer
                Dim v As Integer = hScrlBar.Value
                v += 0 - e.Delta
                If v < hScrlBar.Minimum Then
                    v = hScrlBar.Minimum
                End If
                maxValue = hScrlBar.Maximum - (hScrlBar.LargeChange - 1)
                If v > maxValue Then
                    v = maxValue
                End If
                hScrlBar.Value = v
                setHorizontalPositions()
            End If
        End If
    End Sub

    ''' <summary>
    ''' While the pointer is over the grids, ignoreSpaceBar is set and a message filter is
    ''' registered with this panel's handle. mainPanel_MouseLeave undoes both, so the two handlers
    ''' must stay paired.
    ''' </summary>
    Private Sub mainPanel_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles mainPanel.MouseEnter
        Try
            ApplicationLevelKeyboardEvents.ignoreSpaceBar = True
            If My.Settings.mouseWheelScrollsGrid Then
                RedirectMessageFilter.AddMessageFilter(Me.Handle)
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub mainPanel_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles mainPanel.MouseLeave
        Try
            ApplicationLevelKeyboardEvents.ignoreSpaceBar = False
            If My.Settings.mouseWheelScrollsGrid Then
                RedirectMessageFilter.RemoveMessageFilter()
            End If
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' A size change alters the overflow, so the ranges and positions are recomputed.
    ''' </summary>
    Private Sub mainPanel_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles mainPanel.SizeChanged
        resizeScrollBars()
    End Sub
End Class
