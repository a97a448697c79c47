' Hosts any control inside a fill panel and replaces its native scroll bars with two painted bars
' docked right and bottom. When the hosted control needs a bar, it is sized one native bar
' thickness wider or taller than the fill panel, so its own bars fall outside the visible area but
' still do the scrolling. Range, page and position are read from the hosted control's window with
' GetScrollInfo and copied into the painted bars. When a painted bar's value changes, SetScrollPos
' plus a WM_VSCROLL or WM_HSCROLL thumb-track message move the hosted control to match. Wheel,
' key, expand, collapse and resize handlers trigger the re-reads, so the two sides stay in step
' only through them.
Imports System.Drawing
Imports System.Runtime.InteropServices


Public Class CustomScrollablePanel
    Inherits UserControl

    ''' <summary>
    ''' Bar selectors and SCROLLINFO mask bits from the Win32 scroll bar API; SIF_ALL combines
    ''' range, page, position and track position so one call fills every field.
    ''' </summary>
    Private Const SB_VERT As Integer = 1
    Private Const SIF_RANGE As Integer = &H1
    Private Const SIF_PAGE As Integer = &H2
    Private Const SIF_POS As Integer = &H4
    Private Const SIF_TRACKPOS As Integer = &H10 ' 16 in decimal
    Private Const SIF_ALL As Integer = (SIF_RANGE Or SIF_PAGE Or SIF_POS Or SIF_TRACKPOS)
    Private Const SB_HORZ As Integer = &H0    ' 0 in decimal
    Private Const SB_BOTH As Integer = 3
    Private Const WM_VSCROLL As Integer = &H115 ' 277 in decimal
    Private Const WM_HSCROLL As Integer = &H114
    Private Const SB_THUMBTRACK As Integer = 5
    ''' <summary>
    ''' Field order and types must match the Win32 SCROLLINFO layout, because the struct is passed
    ''' by reference to GetScrollInfo; seven 4-byte integers give the 28 that Marshal.SizeOf puts in
    ''' cbSize before each call.
    ''' </summary>
    Public Structure SCROLLINFO
        Public cbSize As Integer
        Public fMask As Integer
        Public nMin As Integer
        Public nMax As Integer
        Public nPage As Integer
        Public nPos As Integer
        Public nTrackPos As Integer
    End Structure

    <DllImport("user32.dll", SetLastError:=True, EntryPoint:="GetScrollInfo")>
    Private Shared Function GetScrollInfoNative(ByVal hWnd As IntPtr, ByVal nBar As Integer, ByRef lpsi As SCROLLINFO) As Boolean
    End Function

    ' Where user32 lacks the entry point (Mono), the call fails as it does for a control with no
    ' scroll range: the control keeps its own scroll bars.
    Private Shared Function GetScrollInfo(ByVal hWnd As IntPtr, ByVal nBar As Integer, ByRef lpsi As SCROLLINFO) As Boolean
        Try
            Return GetScrollInfoNative(hWnd, nBar, lpsi)
        Catch ex As TypeLoadException
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Returns the bar's previous position, or 0 when the call fails.
    ''' </summary>
    <DllImport("user32.dll", SetLastError:=True)>
    Private Shared Function SetScrollPos(ByVal hWnd As IntPtr, ByVal nBar As Integer, ByVal nPos As Integer, ByVal redraw As Boolean) As Integer
    End Function

    <DllImport("user32.dll")>
    Private Shared Function ShowScrollBar(ByVal hWnd As IntPtr, ByVal wBar As Integer, ByVal bShow As Boolean) As Boolean
    End Function

    ''' <summary>
    ''' SendMessage delivers the scroll message straight to the hosted control's window procedure
    ''' and waits until it has been handled.
    ''' </summary>
    <DllImport("user32.dll", CharSet:=CharSet.Auto)>
    Private Shared Function SendMessage(ByVal hWnd As IntPtr, msg As Integer, ByVal wParam As IntPtr, ByVal lParam As IntPtr) As IntPtr
    End Function


    ''' <summary>
    ''' WithEvents lets the Handles clauses below wire ScrollValueChanged for both bars;
    ''' scrollBarPanel is the vertical bar and scrollBarPanelH the horizontal one.
    ''' </summary>
    Private WithEvents scrollBarPanel As CustomScrollbarPanel
    Private WithEvents scrollBarPanelH As CustomScrollbarPanel
    ''' <summary>
    ''' Clips the hosted control: anything it draws beyond this panel's bounds, including its
    ''' enlarged native bars, is cut off.
    ''' </summary>
    Private WithEvents contentPanel As Panel
    Private _contentControl As Control
    Public Sub New()
        scrollBarPanel = New CustomScrollbarPanel()
        scrollBarPanelH = New CustomScrollbarPanel()
        contentPanel = New Panel()
        ' The bar thickness is the scrollBarWidth setting multiplied by this factor, using its
        ' Width part for the vertical bar and its Height part for the horizontal one.
        Dim factor As SizeF = GetScaleFactorFor1080p()
        Me.SuspendLayout()
        ' contentPanel: fills remaining space
        contentPanel.Dock = DockStyle.Fill
        ' WinForms docks from the last-added control backwards, so adding the fill panel first
        ' lets the bars added below claim the right and bottom edges before this panel takes what
        ' is left.
        Me.Controls.Add(contentPanel)

        ' scrollBarPanelV: vertical scrollbar on the right side
        scrollBarPanel.Dock = DockStyle.Right
        scrollBarPanel.Width = CInt(My.Settings.scrollBarWidth * factor.Width)
        Me.Controls.Add(scrollBarPanel)
        scrollBarPanelH.Dock = DockStyle.Bottom
        scrollBarPanelH.Height = CInt(My.Settings.scrollBarWidth * factor.Height)
        ' Added last, the horizontal bar is docked first and spans the full bottom width; the
        ' vertical bar then runs down the right side above it.
        Me.Controls.Add(scrollBarPanelH)


        ' Layout was suspended so the three docked panels are arranged in one pass here rather
        ' than after each Add.
        Me.ResumeLayout()
    End Sub

    ''' <summary>
    ''' Represents the control being scrolled.
    ''' You assign any Control (e.g. a ListBox or TreeView) to this property.
    ''' </summary>
    Public Property ContentControl As Control
        Get
            Return _contentControl
        End Get
        Set(value As Control)
            ' Remove previous content control if set.
            If _contentControl IsNot Nothing Then
                ' Handlers are removed before the field is reassigned, because removeScrollHandler
                ' reads _contentControl to know which events to detach.
                contentPanel.Controls.Remove(_contentControl)
                removeScrollHandler()
            End If
            _contentControl = value
            If _contentControl IsNot Nothing Then
                ' Position at top-left and add to contentPanel.
                _contentControl.Location = New Point(0, 0)
                ' Placed at the top-left so any excess size spills only to the right and bottom,
                ' where fitContentControl hides the native bars.
                contentPanel.Controls.Add(_contentControl)
                ' Sizing runs before handlers are attached; UpdateScrollBar then copies the new
                ' control's range. With Nothing assigned, UpdateScrollBar does nothing and the
                ' bars keep their last values.
                fitContentControl()
                addScrollHandler()
            End If
            UpdateScrollBar()
        End Set
    End Property

    ''' <summary>
    ''' Only ListBox and MyTreeView get handlers; any other hosted control updates its painted bars
    ''' only on resize.
    ''' </summary>
    Private Sub addScrollHandler()
        If TypeOf _contentControl Is ListBox Then
            Dim listBox As ListBox = CType(_contentControl, ListBox)
            AddHandler listBox.KeyDown, AddressOf listBox_KeyDown
            AddHandler listBox.MouseWheel, AddressOf listBox_MouseWheel
            AddHandler listBox.BackColorChanged, AddressOf listBox_BackColorChanged
        End If
        If TypeOf _contentControl Is MyTreeView Then
            Dim myTreeView As MyTreeView = CType(_contentControl, MyTreeView)
            AddHandler myTreeView.KeyDown, AddressOf treeView_keyDown
            AddHandler myTreeView.MouseWheel, AddressOf treeView_MouseWheel
            AddHandler myTreeView.AfterExpand, AddressOf myTreeView_AfterExpand
            AddHandler myTreeView.AfterCollapse, AddressOf myTreeView_AfterCollapse
            AddHandler myTreeView.horizMouseWheel, AddressOf treeView_horizMouseWheel
        End If
    End Sub
    ''' <summary>
    ''' Must mirror addScrollHandler event for event, since RemoveHandler only detaches the same
    ''' AddressOf targets that were added.
    ''' </summary>
    Private Sub removeScrollHandler()
        If TypeOf _contentControl Is ListBox Then
            Dim listBox As ListBox = CType(_contentControl, ListBox)
            RemoveHandler listBox.KeyDown, AddressOf listBox_KeyDown
            RemoveHandler listBox.MouseWheel, AddressOf listBox_MouseWheel
            RemoveHandler listBox.BackColorChanged, AddressOf listBox_BackColorChanged
        End If
        If TypeOf _contentControl Is MyTreeView Then
            Dim myTreeView As MyTreeView = CType(_contentControl, MyTreeView)
            RemoveHandler myTreeView.KeyDown, AddressOf treeView_keyDown
            RemoveHandler myTreeView.MouseWheel, AddressOf treeView_MouseWheel
            RemoveHandler myTreeView.AfterExpand, AddressOf myTreeView_AfterExpand
            RemoveHandler myTreeView.AfterCollapse, AddressOf myTreeView_AfterCollapse
            RemoveHandler myTreeView.horizMouseWheel, AddressOf treeView_horizMouseWheel
        End If
    End Sub
    Private Sub listBox_MouseWheel(sender As Object, e As MouseEventArgs)
        setScrollValues()
    End Sub
    ''' <summary>
    ''' Copies the list's back colour into both bars' background brush; the field is plain, so the
    ''' new colour shows on each bar's next repaint.
    ''' </summary>
    Private Sub listBox_BackColorChanged(sender As Object, e As EventArgs)
        Dim listBox As ListBox = CType(sender, ListBox)
        scrollBarPanel.backBrush = New SolidBrush(listBox.BackColor)
        scrollBarPanelH.backBrush = New SolidBrush(listBox.BackColor)
    End Sub
    Private Sub treeView_MouseWheel(sender As Object, e As MouseEventArgs)
        setScrollValues()
    End Sub
    ''' <summary>
    ''' Re-reads both positions after a horizontal wheel event from the tree.
    ''' </summary>
    Private Sub treeView_horizMouseWheel()
        setScrollValues()
    End Sub
    ''' <summary>
    ''' Expanding changes the tree's range, so range and page are read first, then bar visibility,
    ''' which depends on page, then the position.
    ''' </summary>
    Private Sub myTreeView_AfterExpand(sender As Object, e As TreeViewEventArgs)
        UpdateScrollBar()
        fitContentControl()
        setScrollValues()
        ' Re-runs docking in case fitContentControl just showed or hid a bar.
        Me.PerformLayout()
    End Sub
    Private Sub myTreeView_AfterCollapse(sender As Object, e As TreeViewEventArgs)
        UpdateScrollBar()
        fitContentControl()
        setScrollValues()
        Me.PerformLayout()
    End Sub
    Private Sub listBox_KeyDown(sender As Object, e As KeyEventArgs)
        setScrollValues()
    End Sub
    Private Sub treeView_keyDown(sender As Object, e As KeyEventArgs)
        setScrollValues()
    End Sub

    ''' <summary>
    ''' Reads the native positions and pushes them into the painted bars. A changed value raises
    ''' ScrollValueChanged, which writes the same position back through SetScrollPosition; because
    ''' the event fires only on a real change, this does not loop. A position above a bar's Maximum
    ''' is clamped.
    ''' </summary>
    Public Sub setScrollValues()
        If _contentControl IsNot Nothing Then
            ' Get the actual scroll position from _contentControl
            Dim pos As Integer = GetScrollPosition(_contentControl)
            Dim posH As Integer = GetHorizontalScrollPosition(_contentControl)

            ' Update the scrollBarPanel's ScrollValue based on _contentControl's scroll position
            scrollBarPanel.ScrollValue = pos
            scrollBarPanelH.ScrollValue = posH
        End If
    End Sub
    ''' <summary>
    ''' Update the scrollbar properties based on the current content control.
    ''' </summary>
    Public Sub UpdateScrollBar()
        If _contentControl IsNot Nothing Then
            ' Maximum and LargeChange come from the native range, e.g. nMax 99 and nPage 20 give
            ' Maximum 80 and LargeChange 20, so the thumb fraction LargeChange / (Maximum +
            ' LargeChange) is 20/100, the visible share of the content.
            scrollBarPanel.Maximum = GetMaxScrollValue(_contentControl)
            scrollBarPanel.LargeChange = GetLargeChangeValue(_contentControl)
            scrollBarPanelH.Maximum = GetMaxScrollValueHorizontal(_contentControl)
            scrollBarPanelH.LargeChange = GetLargeChangeValueHorizontal(_contentControl)
        End If
    End Sub

    ''' <summary>
    ''' A painted-bar change from the mouse, arrows or setScrollValues is forwarded to the native
    ''' bar and content.
    ''' </summary>
    Private Sub scrollBarPanel_ScrollValueChanged(sender As Object, e As EventArgs) Handles scrollBarPanel.ScrollValueChanged
        If _contentControl IsNot Nothing Then
            SetScrollPosition(_contentControl, scrollBarPanel.ScrollValue)
        End If
    End Sub
    Private Sub scrollBarPanelH_ScrollValueChanged(sender As Object, e As EventArgs) Handles scrollBarPanelH.ScrollValueChanged
        If _contentControl IsNot Nothing Then
            SetHorizontalScrollPosition(_contentControl, scrollBarPanelH.ScrollValue)
        End If
    End Sub
    ''' <summary>
    ''' Resizing changes how many rows or pixels fit, so range and page are re-read before the
    ''' hosted control is refitted.
    ''' </summary>
    Protected Overrides Sub OnResize(ByVal e As EventArgs)
        MyBase.OnResize(e)
        UpdateScrollBar()
        fitContentControl()
    End Sub

    ''' <summary>
    ''' Also fires when a bar's visibility change re-docks the fill panel, so the hosted control is
    ''' refitted to the new space.
    ''' </summary>
    Private Sub contentPanel_SizeChanged(sender As Object, e As EventArgs) Handles contentPanel.SizeChanged
        UpdateScrollBar()
        fitContentControl()
    End Sub

    ''' <summary>
    ''' Sizes the hosted control so that each native bar it needs sits just past the fill panel's
    ''' edge, and shows each painted bar only when the matching native bar is needed.
    ''' </summary>
    Private Sub fitContentControl()
        ' Stays True for controls other than ListBox and TreeView, so their height is always
        ' enlarged and the horizontal painted bar shown.
        Dim hBarVisible As Boolean = True ' Assume horizontal scrollbar is visible by default
        If _contentControl IsNot Nothing Then
            If getScrollVisible(_contentControl) Then
                ' Widening by the native bar width pushes the native vertical bar past the fill
                ' panel's right edge, where it is clipped and the painted bar takes its place.
                _contentControl.Width = contentPanel.Width + SystemInformation.VerticalScrollBarWidth
                scrollBarPanel.Visible = True
            Else
                _contentControl.Width = contentPanel.Width
                scrollBarPanel.Visible = False
            End If

            ' Check if _contentControl is a ListBox
            If TypeOf _contentControl Is ListBox Then
                ' For a ListBox this follows the HorizontalScrollbar property, not whether the
                ' items currently overflow.
                hBarVisible = CType(_contentControl, ListBox).HorizontalScrollbar
            End If
            If TypeOf _contentControl Is TreeView Then
                ' For a TreeView the native horizontal bar's page decides, so the bar appears only
                ' when the tree actually scrolls sideways.
                hBarVisible = getHorizontalScrollVisible(_contentControl)
            End If
            If hBarVisible Then
                ' Same clipping as for width: the native horizontal bar ends up below the fill
                ' panel's bottom edge.
                _contentControl.Height = contentPanel.Height + SystemInformation.HorizontalScrollBarHeight
                scrollBarPanelH.Visible = True
            Else
                _contentControl.Height = contentPanel.Height
                scrollBarPanelH.Visible = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' Hides both native bars; the result reflects only the horizontal call.
    ''' </summary>
    Public Function hideScrollBars(ctrl As Control) As Boolean
        ShowScrollBar(ctrl.Handle, SB_VERT, False)
        Return ShowScrollBar(ctrl.Handle, SB_HORZ, False)
    End Function

    ' Returns maximum scroll value (from nMax - nPage + 1).
    Public Function GetMaxScrollValue(ctrl As Control) As Integer
        ' For example nMin 0, nMax 99 and nPage 20 give 80, the largest position the top of the
        ' page can reach; a failed call gives 0, which pins the painted bar at its start.
        Dim si As New SCROLLINFO()
        si.cbSize = Marshal.SizeOf(si)
        si.fMask = SIF_ALL
        Dim result As Boolean = CustomScrollablePanel.GetScrollInfo(ctrl.Handle, SB_VERT, si)
        If result Then
            Return si.nMax - si.nPage + 1
        End If
        Return 0
    End Function
    ' Returns the large change value (nPage).
    Public Function GetLargeChangeValue(ctrl As Control) As Integer
        ' nPage is the count of units shown at once, used both for page jumps and for the thumb's
        ' share of the track.
        Dim si As New SCROLLINFO()
        si.cbSize = Marshal.SizeOf(si)
        si.fMask = SIF_ALL
        Dim result As Boolean = CustomScrollablePanel.GetScrollInfo(ctrl.Handle, SB_VERT, si)
        If result Then
            Return si.nPage
        End If
        Return 0
    End Function
    ' Checks if the vertical scrollbar is visible.
    Public Function getScrollVisible(ctrl As Control) As Boolean
        ' The call fails when the window has no vertical scroll range, giving False; on success
        ' any page above 0 counts as visible.
        Dim si As New SCROLLINFO()
        si.cbSize = Marshal.SizeOf(si)
        si.fMask = SIF_ALL
        Dim result As Boolean = CustomScrollablePanel.GetScrollInfo(ctrl.Handle, SB_VERT, si)
        If result Then
            Return si.nPage > 0
        End If
        Return False
    End Function
    ' Checks if the horizontal scrollbar is visible.
    Public Function getHorizontalScrollVisible(ctrl As Control) As Boolean
        Dim si As New SCROLLINFO()
        si.cbSize = Marshal.SizeOf(si)
        si.fMask = SIF_ALL
        ' Unlike the vertical check, a page of exactly 1 counts as not visible here.
        Dim result As Boolean = CustomScrollablePanel.GetScrollInfo(ctrl.Handle, SB_HORZ, si)
        If result Then
            Return si.nPage > 1
        End If
        Return False
    End Function

    Public Function SetScrollPosition(ctrl As Control, pos As Integer) As Boolean
        ' SetScrollPos only moves the native thumb; the WM_VSCROLL message that follows is what
        ' makes the control scroll its content.
        Dim retPos As Integer = CustomScrollablePanel.SetScrollPos(ctrl.Handle, SB_VERT, pos, True)
        ' SB_THUMBTRACK goes in the low word and the position in the high word, e.g. pos 40 gives
        ' &H280005; only the low 16 bits of pos fit there.
        Dim wParam As Integer = (SB_THUMBTRACK Or (pos << 16))
        SendMessage(ctrl.Handle, WM_VSCROLL, New IntPtr(wParam), IntPtr.Zero)
        ' The Boolean result is True when SetScrollPos reported a nonzero previous position.
        Return retPos
    End Function
    ' Sets the horizontal scroll position (nPos) using SB_HORZ.
    Public Function SetHorizontalScrollPosition(ctrl As Control, pos As Integer) As Boolean
        ' Horizontal counterpart of SetScrollPosition, using SB_HORZ and WM_HSCROLL.
        Dim nPos As Integer = CustomScrollablePanel.SetScrollPos(ctrl.Handle, SB_HORZ, pos, True)
        Dim wParam As Integer = (SB_THUMBTRACK Or (pos << 16))
        SendMessage(ctrl.Handle, WM_HSCROLL, New IntPtr(wParam), IntPtr.Zero)
        Return nPos
    End Function
    Public Function GetScrollPosition(ctrl As Control) As Integer
        Dim si As New SCROLLINFO()
        si.cbSize = Marshal.SizeOf(si)
        ' Only the position is requested; on failure 0 is returned, so the painted bar moves to
        ' its start.
        si.fMask = SIF_POS
        Dim result As Boolean = CustomScrollablePanel.GetScrollInfo(ctrl.Handle, SB_VERT, si)
        If result Then
            Return si.nPos
        End If
        Return 0
    End Function
    ''' <summary>
    ''' Horizontal version of GetMaxScrollValue, with the same nMax - nPage + 1 rule and 0 on
    ''' failure.
    ''' </summary>
    Public Function GetMaxScrollValueHorizontal(ctrl As Control) As Integer
        Dim si As New SCROLLINFO()
        si.cbSize = Marshal.SizeOf(si)
        si.fMask = SIF_ALL
        Dim result As Boolean = CustomScrollablePanel.GetScrollInfo(ctrl.Handle, SB_HORZ, si)
        If result Then
            Return si.nMax - si.nPage + 1
        End If
        Return 0
    End Function
    ''' <summary>
    ''' Horizontal page size, used as the horizontal bar's LargeChange.
    ''' </summary>
    Public Function GetLargeChangeValueHorizontal(ctrl As Control) As Integer
        Dim si As New SCROLLINFO()
        si.cbSize = Marshal.SizeOf(si)
        si.fMask = SIF_ALL
        Dim result As Boolean = CustomScrollablePanel.GetScrollInfo(ctrl.Handle, SB_HORZ, si)
        If result Then
            Return si.nPage
        End If
        Return 0
    End Function
    ' Gets the horizontal scroll position.
    Public Function GetHorizontalScrollPosition(ctrl As Control) As Integer
        Dim si As New SCROLLINFO()
        si.cbSize = Marshal.SizeOf(si)
        ' Position only; 0 when the window has no horizontal range.
        si.fMask = SIF_POS
        Dim result As Boolean = CustomScrollablePanel.GetScrollInfo(ctrl.Handle, SB_HORZ, si)
        If result Then
            Return si.nPos
        End If
        Return 0
    End Function


    ''' <summary>
    ''' An inner panel used to simulate a scrollbar when scrolling in the parent panel.
    ''' </summary>
    Public Class CustomScrollbarPanel
        Inherits Panel
        ''' <summary>
        ''' Public so the outer control can replace it when the hosted list's back colour changes.
        ''' </summary>
        Public backBrush As New SolidBrush(Color.White)
        ' Thumb color
        Private Shared lightThumbColor As Color = Color.FromArgb(176, 176, 176)

        ' Private backing fields for properties
        Private _scrollValue As Integer = 0
        ''' <summary>
        ''' Defaults used until the outer control copies real values from the hosted control.
        ''' </summary>
        Private _maximum As Integer = 100
        Private _largeChange As Integer = 10
        Private _smallChange As Integer = 1

        ' Timer for repeated scrolling when arrow icons are held.
        Private arrowRepeatTimer As Timer
        ''' <summary>
        ''' Holds "Decrement", "Increment" or empty, telling the repeat timer which way to step.
        ''' </summary>
        Private arrowPressed As String = ""
        ''' <summary>
        ''' Delays in milliseconds: a held arrow waits 400 ms before repeating, then repeats every
        ''' 100 ms.
        ''' </summary>
        Private arrowInitialDelay As Integer = 400
        Private arrowRepeatInterval As Integer = 100

        ' Raised whenever ScrollValue changes.
        Public Event ScrollValueChanged As EventHandler

        ''' <summary>
        ''' True only between a press on the thumb and the next mouse release.
        ''' </summary>
        Private _dragging As Boolean = False
        ''' <summary>
        ''' Distance from the thumb's leading edge to the press point, kept so dragging does not
        ''' snap the thumb's edge to the pointer.
        ''' </summary>
        Private _dragOffset As Integer = 0

        ' SolidBrush used to fill the thumb's rectangle.
        Private thumbBrush As New SolidBrush(lightThumbColor)

        ' Property: ScrollValue (0 to Maximum)
        Public Property ScrollValue As Integer
            Get
                Return _scrollValue
            End Get
            Set(value As Integer)
                ' Clamp between 0 and Maximum.
                Dim newValue = Math.Max(0, Math.Min(value, _maximum))
                ' The event is raised only on a real change, which keeps the two-way sync with the
                ' hosted control from looping.
                If newValue <> _scrollValue Then
                    _scrollValue = newValue
                    Me.Invalidate() ' Refresh the control
                    RaiseEvent ScrollValueChanged(Me, EventArgs.Empty)
                End If
            End Set
        End Property

        ' Property: Maximum
        Public Property Maximum As Integer
            Get
                Return _maximum
            End Get
            Set(value As Integer)
                ' Ensure Maximum is non-negative.
                _maximum = Math.Max(0, value)
                ' The current ScrollValue is left as is; it is brought into range on its next
                ' assignment.
                Me.Invalidate()
            End Set
        End Property

        ' Property: LargeChange – used for drawing the thumb.
        Public Property LargeChange As Integer
            Get
                Return _largeChange
            End Get
            Set(value As Integer)
                ' Zero is allowed; the thumb then falls back to its 20-pixel minimum length.
                _largeChange = Math.Max(0, value)
                Me.Invalidate()
            End Set
        End Property

        ' Property: SmallChange – used for arrow scrolling.
        Public Property SmallChange As Integer
            Get
                Return _smallChange
            End Get
            Set(value As Integer)
                ' Kept at least 1 so each arrow press and timer tick moves the value.
                _smallChange = Math.Max(1, value)
                Me.Invalidate()
            End Set
        End Property

        Public Sub New()
            MyBase.New()
            ' Double buffering avoids flicker, since every value change repaints the whole bar.
            Me.DoubleBuffered = True
            ' Create and configure the arrow repeat timer.
            arrowRepeatTimer = New Timer()
            AddHandler arrowRepeatTimer.Tick, AddressOf ArrowRepeatTimer_Tick
            arrowRepeatTimer.Interval = arrowInitialDelay

        End Sub

        ''' <summary>
        ''' Holding an arrow for one second gives the immediate step from OnMouseDown plus ticks
        ''' near 400, 500 … 1000 ms, about eight SmallChange steps in all.
        ''' </summary>
        Private Sub ArrowRepeatTimer_Tick(sender As Object, e As EventArgs)
            If arrowPressed = "Decrement" Then
                ScrollValue = ScrollValue - SmallChange
            ElseIf arrowPressed = "Increment" Then
                ScrollValue = ScrollValue + SmallChange
            End If
            ' After the initial delay, switch to faster repeat interval.
            arrowRepeatTimer.Interval = arrowRepeatInterval
        End Sub

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            MyBase.OnPaint(e)
            Dim g As Graphics = e.Graphics
            g.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias

            ' Clear background.
            g.FillRectangle(backBrush, Me.ClientRectangle)

            ' A bar docked right, or any bar taller than wide, is treated as vertical; this same
            ' test is repeated in the mouse handlers so hit areas match the drawing.
            Dim isVertical As Boolean = (Me.Dock = DockStyle.Right OrElse Me.Height > Me.Width)
            ' Arrow buttons are square, at most 16 pixels along the bar and limited by the bar's
            ' thickness.
            Dim arrowThickness As Integer = If(isVertical, Math.Min(Me.Width, 16), Math.Min(Me.Height, 16))

            Dim firstArrowRect As Rectangle, secondArrowRect As Rectangle
            Dim trackStart As Integer, trackLength As Integer

            If isVertical Then
                ' Vertical: top arrow, bottom arrow.
                firstArrowRect = New Rectangle(0, 0, Me.Width, arrowThickness)
                secondArrowRect = New Rectangle(0, Me.Height - arrowThickness, Me.Width, arrowThickness)
                trackStart = arrowThickness
                ' The track is the span between the two arrow buttons.
                trackLength = Me.Height - arrowThickness * 2
            Else
                ' Horizontal: left arrow, right arrow.
                firstArrowRect = New Rectangle(0, 0, arrowThickness, Me.Height)
                secondArrowRect = New Rectangle(Me.Width - arrowThickness, 0, arrowThickness, Me.Height)
                trackStart = arrowThickness
                trackLength = Me.Width - arrowThickness * 2
            End If

            ' Create a white brush for filling arrow button backgrounds.
            Dim whiteBrush As New SolidBrush(Color.White)

            ' Draw solid white filled rectangles for the arrow buttons.
            g.FillRectangle(whiteBrush, firstArrowRect)
            g.FillRectangle(whiteBrush, secondArrowRect)

            ' Use a black brush to fill arrow glyphs.
            Dim arrowBrush As New SolidBrush(Color.Black)

            If isVertical Then
                ' For vertical scrollbars, draw triangles pointing up and down.
                Dim centerTop As New PointF(firstArrowRect.X + firstArrowRect.Width / 2, firstArrowRect.Y + firstArrowRect.Height / 2)
                ' Each glyph is a triangle 10 pixels wide and 5 pixels tall, centred in its
                ' button.
                Dim arrowUp() As PointF = {
                    New PointF(centerTop.X - 5, centerTop.Y + 2),
                    New PointF(centerTop.X + 5, centerTop.Y + 2),
                    New PointF(centerTop.X, centerTop.Y - 3)
                }
                g.FillPolygon(arrowBrush, arrowUp)

                Dim centerBottom As New PointF(secondArrowRect.X + secondArrowRect.Width / 2, secondArrowRect.Y + secondArrowRect.Height / 2)
                Dim arrowDown() As PointF = {
                    New PointF(centerBottom.X - 5, centerBottom.Y - 2),
                    New PointF(centerBottom.X + 5, centerBottom.Y - 2),
                    New PointF(centerBottom.X, centerBottom.Y + 3)
                }
                g.FillPolygon(arrowBrush, arrowDown)
            Else
                ' For horizontal scrollbars, draw triangles pointing left and right.
                Dim centerLeft As New PointF(firstArrowRect.X + firstArrowRect.Width / 2, firstArrowRect.Y + firstArrowRect.Height / 2)
                Dim arrowLeft() As PointF = {
                    New PointF(centerLeft.X + 2, centerLeft.Y - 5),
                    New PointF(centerLeft.X + 2, centerLeft.Y + 5),
                    New PointF(centerLeft.X - 3, centerLeft.Y)
                }
                g.FillPolygon(arrowBrush, arrowLeft)

                Dim centerRight As New PointF(secondArrowRect.X + secondArrowRect.Width / 2, secondArrowRect.Y + secondArrowRect.Height / 2)
                Dim arrowRight() As PointF = {
                    New PointF(centerRight.X - 2, centerRight.Y - 5),
                    New PointF(centerRight.X - 2, centerRight.Y + 5),
                    New PointF(centerRight.X + 3, centerRight.Y)
                }
                g.FillPolygon(arrowBrush, arrowRight)
            End If
            ' These brushes are created per paint and released here; backBrush and thumbBrush are
            ' fields kept across paints.
            whiteBrush.Dispose()
            arrowBrush.Dispose()

            ' Draw the thumb with a rounded rectangle.
            If isVertical Then
                ' For vertical orientation, the thumb's height reflects the ratio of visible content.
                Dim thumbLength As Integer = If(_maximum > 0, Math.Max(CInt((CDbl(LargeChange) / (Maximum + LargeChange)) * trackLength), 20), trackLength)
                ' For a 16-wide, 232-tall bar the track is 200; Maximum 990 and LargeChange 10
                ' give 10/1000*200 = 2, raised to 20, leaving 180; ScrollValue 495 then puts the
                ' thumb 90 below the track start, at y 106.
                Dim thumbTrackLength As Integer = trackLength - thumbLength
                ' Compute thumbOffset using a float conversion for clarity
                Dim thumbOffset As Integer = If(_maximum > 0, CInt((_scrollValue / CSng(_maximum)) * thumbTrackLength), 0)
                ' Define the thumb rectangle with the full width.
                Dim thumbRect As New Rectangle(0, trackStart + thumbOffset, Me.Width, thumbLength)
                ' Four 90-degree arcs in 10×10 boxes at the corners, joined by CloseFigure, give
                ' the rounded thumb outline.
                Dim cornerSize As Integer = 10
                Using path As New Drawing2D.GraphicsPath()
                    path.AddArc(thumbRect.X, thumbRect.Y, cornerSize, cornerSize, 180, 90)
                    path.AddArc(thumbRect.Right - cornerSize, thumbRect.Y, cornerSize, cornerSize, 270, 90)
                    path.AddArc(thumbRect.Right - cornerSize, thumbRect.Bottom - cornerSize, cornerSize, cornerSize, 0, 90)
                    path.AddArc(thumbRect.X, thumbRect.Bottom - cornerSize, cornerSize, cornerSize, 90, 90)
                    path.CloseFigure()
                    g.FillPath(thumbBrush, path)
                End Using
            Else
                ' Same thumb sizing and placement as the vertical case, laid along X.
                Dim thumbLength As Integer = If(_maximum > 0, Math.Max(CInt((CDbl(LargeChange) / (Maximum + LargeChange)) * trackLength), 20), trackLength)
                Dim thumbTrackLength As Integer = trackLength - thumbLength
                ' Compute thumbOffset using float conversion.
                Dim thumbOffset As Integer = If(_maximum > 0, CInt((_scrollValue / CSng(_maximum)) * thumbTrackLength), 0)
                Dim thumbRect As New Rectangle(trackStart + thumbOffset, 0, thumbLength, Me.Height)
                Dim cornerSize As Integer = 10
                Using path As New Drawing2D.GraphicsPath()
                    path.AddArc(thumbRect.X, thumbRect.Y, cornerSize, cornerSize, 180, 90)
                    path.AddArc(thumbRect.Right - cornerSize, thumbRect.Y, cornerSize, cornerSize, 270, 90)
                    path.AddArc(thumbRect.Right - cornerSize, thumbRect.Bottom - cornerSize, cornerSize, cornerSize, 0, 90)
                    path.AddArc(thumbRect.X, thumbRect.Bottom - cornerSize, cornerSize, cornerSize, 90, 90)
                    path.CloseFigure()
                    g.FillPath(thumbBrush, path)
                End Using
            End If
        End Sub

        Protected Overrides Sub OnMouseDown(e As MouseEventArgs)
            MyBase.OnMouseDown(e)
            Dim isVertical As Boolean = (Me.Dock = DockStyle.Right OrElse Me.Height > Me.Width)
            Dim arrowThickness As Integer = If(isVertical, Math.Min(Me.Width, 16), Math.Min(Me.Height, 16))
            Dim firstArrowRect As Rectangle, secondArrowRect As Rectangle
            Dim trackStart As Integer, trackLength As Integer

            If isVertical Then
                firstArrowRect = New Rectangle(0, 0, Me.Width, arrowThickness)
                secondArrowRect = New Rectangle(0, Me.Height - arrowThickness, Me.Width, arrowThickness)
                trackStart = arrowThickness
                trackLength = Me.Height - arrowThickness * 2
            Else
                firstArrowRect = New Rectangle(0, 0, arrowThickness, Me.Height)
                secondArrowRect = New Rectangle(Me.Width - arrowThickness, 0, arrowThickness, Me.Height)
                trackStart = arrowThickness
                trackLength = Me.Width - arrowThickness * 2
            End If

            ' Check if an arrow was clicked.
            If firstArrowRect.Contains(e.Location) Then
                ' One step is taken right away, then the timer is restarted with the long first
                ' delay so a quick click does not repeat.
                arrowPressed = "Decrement"
                ScrollValue = ScrollValue - SmallChange
                arrowRepeatTimer.Interval = arrowInitialDelay
                arrowRepeatTimer.Start()
                Exit Sub
            ElseIf secondArrowRect.Contains(e.Location) Then
                arrowPressed = "Increment"
                ScrollValue = ScrollValue + SmallChange
                arrowRepeatTimer.Interval = arrowInitialDelay
                arrowRepeatTimer.Start()
                Exit Sub
            End If

            ' Compute thumb geometry (same logic as painting).
            Dim thumbLength As Integer, thumbTrackLength As Integer, thumbOffset As Integer
            Dim thumbRect As Rectangle
            ' Thumb geometry must stay identical to OnPaint, or presses would hit where the thumb
            ' is not drawn.
            If isVertical Then
                thumbLength = If(_maximum > 0, Math.Max(CInt((CDbl(LargeChange) / (Maximum + LargeChange)) * trackLength), 20), trackLength)
                thumbTrackLength = trackLength - thumbLength
                thumbOffset = If(_maximum > 0, CInt((_scrollValue / CSng(_maximum)) * thumbTrackLength), 0)
                thumbRect = New Rectangle(0, trackStart + thumbOffset, Me.Width, thumbLength)
            Else
                thumbLength = If(_maximum > 0, Math.Max(CInt((CDbl(LargeChange) / (Maximum + LargeChange)) * trackLength), 20), trackLength)
                thumbTrackLength = trackLength - thumbLength
                thumbOffset = If(_maximum > 0, CInt((_scrollValue / CSng(_maximum)) * thumbTrackLength), 0)
                thumbRect = New Rectangle(trackStart + thumbOffset, 0, thumbLength, Me.Height)
            End If

            If thumbRect.Contains(e.Location) Then
                ' Start dragging the thumb.
                _dragging = True
                ' With the thumb top at y 106 and a press at y 120, the offset is 14, and
                ' OnMouseMove keeps that grip while dragging.
                _dragOffset = If(isVertical, e.Y - thumbRect.Y, e.X - thumbRect.X)
            Else
                ' If clicked outside the thumb, do a large change.
                If isVertical Then
                    ' A press on the track before the thumb pages back by LargeChange; after it,
                    ' pages forward.
                    If e.Y < thumbRect.Y Then
                        ScrollValue = ScrollValue - LargeChange
                    Else
                        ScrollValue = ScrollValue + LargeChange
                    End If
                Else
                    If e.X < thumbRect.X Then
                        ScrollValue = ScrollValue - LargeChange
                    Else
                        ScrollValue = ScrollValue + LargeChange
                    End If
                End If
            End If
        End Sub

        Protected Overrides Sub OnMouseMove(e As MouseEventArgs)
            MyBase.OnMouseMove(e)
            If _dragging Then
                ' Compute geometry on the fly.
                If Me.Dock = DockStyle.Right OrElse Me.Height > Me.Width Then
                    Dim arrowThickness As Integer = Math.Min(Me.Width, 16)
                    Dim trackLength As Integer = Me.Height - arrowThickness * 2
                    ' While dragging, the track lies between the arrow buttons, as in OnPaint,
                    ' measured from the end of the first arrow button.
                    Dim thumbLength As Integer = If(_maximum > 0, Math.Max(CInt((CDbl(LargeChange) / (Maximum + LargeChange)) * trackLength), 20), trackLength)
                    Dim thumbTrackLength As Integer = trackLength - thumbLength
                    ' Converts the pointer to the thumb's distance from the track start, e.g. y
                    ' 150 minus offset 14 minus arrow 16 gives 120, then clamps it to the free
                    ' track.
                    Dim newThumbPos As Integer = e.Y - _dragOffset - arrowThickness
                    newThumbPos = Math.Max(0, Math.Min(newThumbPos, thumbTrackLength))
                    If thumbTrackLength > 0 Then
                        ' This maps the thumb position back to a value. For example, a track of
                        ' 200 with LargeChange 20 and Maximum 80 gives a thumb of 40 and a free
                        ' track of 160. A thumb at 80 then gives 80/160*80 = 40.
                        ScrollValue = CInt((CSng(newThumbPos) / thumbTrackLength) * Maximum)
                    Else
                        ' When the thumb fills the whole track, as with Maximum 0, there is
                        ' nowhere to drag, so the value is held at 0.
                        ScrollValue = 0
                    End If
                Else
                    ' Horizontal drag uses the bar height for arrow size and the width for the
                    ' track.
                    Dim arrowThickness As Integer = Math.Min(Me.Height, 16)
                    Dim trackLength As Integer = Me.Width - arrowThickness * 2
                    Dim thumbLength As Integer = If(_maximum > 0, Math.Max(CInt((CDbl(LargeChange) / (Maximum + LargeChange)) * trackLength), 20), trackLength)
                    Dim thumbTrackLength As Integer = trackLength - thumbLength
                    Dim newThumbPos As Integer = e.X - _dragOffset - arrowThickness
                    newThumbPos = Math.Max(0, Math.Min(newThumbPos, thumbTrackLength))
                    If thumbTrackLength > 0 Then
                        ' Horizontal counterpart of the vertical mapping, using X and the track
                        ' between the arrow buttons.
                        ScrollValue = CInt((CSng(newThumbPos) / thumbTrackLength) * Maximum)
                    Else
                        ScrollValue = 0
                    End If
                End If
            End If
        End Sub

        Protected Overrides Sub OnMouseUp(e As MouseEventArgs)
            MyBase.OnMouseUp(e)
            ' Ends any drag and any held-arrow repeat, whichever was active.
            _dragging = False
            arrowRepeatTimer.Stop()
            arrowPressed = ""
        End Sub
    End Class

End Class
