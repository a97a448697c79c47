' Shows one price ladder per runner of a betfairTabPage's market in a floating form, laid out as a
' grid of rows by columns that the user picks with two up-down controls and that My.Settings
' remembers. addLadders builds the grid of LadderPanels inside bottomPanel. changeRowCols disposes
' that grid and rebuilds it when the grid size or the market changes. scaleHoriz and scaleVert
' stretch the existing ladders when the form is resized or maximised. The constructor subscribes
' to the tab's market, countdown, price, race-detail and suspend events, and FormClosed detaches
' the same set, so each AddHandler needs a matching RemoveHandler. The form also handles dragging
' by its header labels, edge resizing driven by allMouseEvents and a right-click quick-pick menu;
' two Shared helpers open live video and price charts for a tab.
Imports System.Runtime.InteropServices
Imports Newtonsoft
Imports Microsoft
Imports Microsoft.Web.WebView2.Core
Imports System.Net.Http
Imports Newtonsoft.Json
Imports ICSharpCode

Public Class LadderPopup
    ''' <summary>
    ''' Win32 SendMessage, used here only to send WM_SETREDRAW to this form's handle.
    ''' </summary>
    Private Declare Auto Function SendMessage Lib "user32.dll" Alias "SendMessage" (ByVal hWnd As IntPtr, ByVal wMsg As Int32, ByVal wParam As Int32, ByVal lParam As Int32) As Int32
    ''' <summary>
    ''' True between a mouse-down and mouse-up on a header control; while it is set, mouse moves
    ''' reposition the form.
    ''' </summary>
    Dim dragWindow As Boolean
    ''' <summary>
    ''' Offset of the cursor from the form's top-left corner at drag start, in screen pixels, so the
    ''' form keeps the same grip point while it moves.
    ''' </summary>
    Dim dragX, dragY As Int32
    ''' <summary>
    ''' Set by a mouse-down inside the 6-pixel band at the right or bottom edge;
    ''' allMouseEvents_MouseMove then resizes while the left button stays down.
    ''' </summary>
    Dim resizeVert, resizeHoriz As Boolean
    Dim resizeVertY, resizeHorizX As Int32
    Dim rowCount, colCount As Int32
    ''' <summary>
    ''' Indexed from 1 by row and column after ReDim in addLadders; index 0 and any cells past the
    ''' runner count stay Nothing, so every loop over it checks IsNothing.
    ''' </summary>
    Dim ladders(0, 0) As LadderPanel
    Public tb As betfairTabPage
    ''' <summary>
    ''' Starts True so changeRowCols cannot rebuild before the first addLadders has finished;
    ''' addLadders clears it at its end.
    ''' </summary>
    Dim addingLadders As Boolean = True
    ''' <summary>
    ''' Parent of all LadderPanels; CentreLaddersButton_Click and setAutoCentreFlag cast every child
    ''' to LadderPanel, so nothing else may be added to it.
    ''' </summary>
    Dim bottomPanel As New LadderPopUpPanel
    ''' <summary>
    ''' Guards the up-down ValueChanged handlers while code sets their values. The constructor sets
    ''' it, and it stays set until addLadders has written its clamped row and column counts.
    ''' </summary>
    Dim ignoreRowColChange As Boolean
    ''' <summary>
    ''' Per-column width in pixels, restored from settings or set by edge-dragging; 0 means keep the
    ''' width that addLadders computes from the ladders.
    ''' </summary>
    Dim retainWidth As Int32 = 0
    Private WithEvents allMouseEvents As New ApplicationLevelMouseEvents
    Public Event defaultCursorSet()
    Private Const WM_SETREDRAW As Integer = 11
    Private raceStatusLabelBackColorSave, raceStatusLabelForeColorSave As System.Drawing.Color
    ''' <summary>
    ''' wParam 0 stops the window redrawing, so adding many child controls causes no repaint per
    ''' control.
    ''' </summary>
    Sub SuspendDrawing(ByVal parent As Control)
        SendMessage(parent.Handle, WM_SETREDRAW, 0, 0)
    End Sub

    ''' <summary>
    ''' Re-enables drawing, then Refresh forces a full repaint, because invalidations that happened
    ''' while drawing was off were not painted.
    ''' </summary>
    Sub ResumeDrawing(ByVal parent As Control)
        SendMessage(parent.Handle, WM_SETREDRAW, True, 0)
        parent.Refresh()
    End Sub


    ''' <summary>
    ''' Builds one LadderPanel per runner in row-major order, at most r by c, sizes the form and
    ''' bottomPanel around them, then centres and fills each ladder. rowsColsChanged is passed
    ''' through to each LadderPanel.
    ''' </summary>
    Sub addLadders(ByVal r As Int32, ByVal c As Int32, ByVal rowsColsChanged As Boolean)
        Try
            Me.SuspendLayout()
            addingLadders = True
            ' Set on the tab while panels are built, and cleared before the ladders are first
            ' filled with prices below.
            tb.laddersBeingCreated = True

            'Make sure row col is not too large. Make sure there is at least one ladder
            Dim colMaxForR As Int32 = Math.Ceiling(tb.marketDetails.runners.Length / c)
            If colMaxForR < 1 Then colMaxForR = 1
            If r > colMaxForR Then r = colMaxForR
            Dim rowMaxForC As Int32 = Math.Ceiling(tb.marketDetails.runners.Length / r)
            If rowMaxForC < 1 Then rowMaxForC = 1
            If c > rowMaxForC Then c = rowMaxForC

            rowCount = r
            colCount = c

            ' Writing the clamped values back would raise ValueChanged, and changeRowCols would
            ' rebuild again; the flag makes those handlers do nothing. The stored settings keep
            ' the unclamped values.
            ignoreRowColChange = True
            If RowsUpDown.Value <> r Then
                RowsUpDown.Value = r
            End If

            If ColsUpDown.Value <> c Then
                ColsUpDown.Value = c
            End If

            ignoreRowColChange = False
            ReDim ladders(r, c)
            Dim l As myLadderGrid
            Dim idex As Int32 = 0
            ' Undocked so its Left, Top and Width can be set by hand below.
            ToolStrip1.Dock = DockStyle.None
            Dim height As Int32
            ' Row height is the client space left under the header and optional toolbar, split
            ' evenly. With Height 600, TopPanel 30, ToolStrip 25 and r=2: (600-55-7)/2 = 269. The
            ' 7 and 5 margins must match scaleVert and ToolStrip1_VisibleChanged.
            If ToolStrip1.Visible Then
                height = (Me.Height - (TopPanel.Height + ToolStrip1.Height) - 7) / r
            Else
                height = (Me.Height - TopPanel.Height - 5) / r
            End If
            Dim lpArray() As LadderPanel = Nothing
            For i As Int32 = 1 To r
                For j As Int32 = 1 To c
                    l = New myLadderGrid(tb, True)
                    l.binaryMarket = tb.binaryMarket
                    ' Each panel is placed at column offset (j-1) times the grid width and row
                    ' offset (i-1) times height, and gets its running index.
                    Dim lP As New LadderPanel(idex, l, tb, idex, height, (j - 1) * l.Width, (i - 1) * height, True, rowsColsChanged)
                    ReDim Preserve lpArray(idex)
                    lpArray(idex) = lP
                    l.parentPanel = lP
                    ladders(i, j) = lP
                    ' Ratings are computed only for greyhound markets that have racing-post info
                    ' loaded.
                    If Not IsNothing(tb.racingPostInfo) And tb.greyhoundRacing Then
                        lP.ratingsCalcd1()
                    End If
                    idex += 1
                    ' Stops once idex reaches the runner count. With 3 runners, idex becomes 3
                    ' after the third panel, 3+1>3 holds, and both loops exit, so exactly 3 panels
                    ' are made even if r times c is larger.
                    If idex + 1 > tb.marketDetails.runners.Length Then Exit For
                Next
                If idex + 1 > tb.marketDetails.runners.Length Then Exit For
            Next

            ' The 5 extra pixels are the margin that bottomPanel.Width = Me.Width - 5 takes off
            ' below.
            Me.Width = (c * lpArray(0).Width) + 5
            bottomPanel.SuspendLayout()
            bottomPanel.Controls.AddRange(lpArray)
            bottomPanel.ResumeLayout()
            ToolStrip1.Left = 1
            ToolStrip1.Width = Me.Width - 2
            ToolStrip1.Top = TopPanel.Bottom + 1
            bottomPanel.Left = 0
            bottomPanel.Width = Me.Width - 5
            If ToolStrip1.Visible Then
                bottomPanel.Top = ToolStrip1.Bottom + 1
                bottomPanel.Height = Me.Height - (TopPanel.Height + ToolStrip1.Height) - 7
            Else
                bottomPanel.Top = TopPanel.Bottom + 1
                bottomPanel.Height = Me.Height - TopPanel.Height - 5
            End If

            bottomPanel.AutoSize = False
            bottomPanel.BackColor = Color.DarkGray
            bottomPanel.AutoScroll = False
            ' bottomPanel is added with redraw off, so its ladders appear in a single repaint.
            SuspendDrawing(Me)
            Me.Controls.Add(bottomPanel)
            ResumeDrawing(Me)
            tb.laddersBeingCreated = False
            ' Runs only after laddersBeingCreated is cleared. Each grid is flagged to centre,
            ' given the tab's current prices and repainted.
            For i As Int32 = 0 To lpArray.Length - 1
                lpArray(i).lGrid.centerLadder = True
                lpArray(i).lGrid.pricesUpdated(tb)
                lpArray(i).lGrid.Refresh()
            Next
            addingLadders = False
            ' Reapplies a remembered per-column width. For example, retainWidth 302 with 3 columns
            ' sets Width 906, and scaleHoriz then spreads the ladders over it.
            If retainWidth <> 0 Then
                Me.Width = retainWidth * colCount
                scaleHoriz()
            End If
            Me.ResumeLayout()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds the quick-pick submenu from the tab's list on every open. Each item's Tag holds its
    ''' list index as text, which QuickPickMenuItem_DropDownItemClicked turns back into selecIndex,
    ''' so menu order must match list order.
    ''' </summary>
    Private Sub showMenu(p As System.Drawing.Point)
        QuickPickMenuItem.DropDownItems.Clear()
        Dim qpi(tb.quickPickList.Items.Count - 1) As ToolStripMenuItem
        For i As Int32 = 0 To tb.quickPickList.Items.Count - 1
            Dim etn As eventTreeNode = tb.quickPickList.Items(i)
            qpi(i) = New ToolStripMenuItem(etn.ToString)
            qpi(i).Tag = i.ToString
        Next
        QuickPickMenuItem.DropDownItems.AddRange(qpi)
        LPopupMenu.Show(p)
    End Sub

    Private Sub CloseButton_Click(sender As Object, e As EventArgs) Handles CloseButton.Click
        Me.Close()
    End Sub

    Private Sub TopPanel_MouseClick(sender As Object, e As MouseEventArgs) Handles TopPanel.MouseClick
        If e.Button = Windows.Forms.MouseButtons.Right Then
            Dim p As Drawing.Point = Me.PointToScreen(e.Location)
            showMenu(p)
        End If
    End Sub

    ''' <summary>
    ''' Records where in the form the cursor grabbed it; TopPanel_MouseMove keeps that offset as the
    ''' form moves.
    ''' </summary>
    Private Sub TopPanel_MouseDown(sender As Object, e As MouseEventArgs) Handles TopPanel.MouseDown
        dragWindow = True
        Dim p As Drawing.Point = TopPanel.PointToScreen(e.Location)
        dragX = p.X - Me.Left
        dragY = p.Y - Me.Top
    End Sub

    ''' <summary>
    ''' Leaving the control ends the drag, so a drag stops when the cursor moves off the header
    ''' faster than the form follows.
    ''' </summary>
    Private Sub TopPanel_MouseLeave(sender As Object, e As EventArgs) Handles TopPanel.MouseLeave
        dragWindow = False
    End Sub

    Private Sub TopPanel_MouseMove(sender As Object, e As MouseEventArgs) Handles TopPanel.MouseMove
        If dragWindow Then
            Dim p As Drawing.Point = TopPanel.PointToScreen(e.Location)
            Me.Left = p.X - dragX
            Me.Top = p.Y - dragY
        End If
    End Sub

    Private Sub TopPanel_MouseUp(sender As Object, e As MouseEventArgs) Handles TopPanel.MouseUp
        dragWindow = False
    End Sub

    ''' <summary>
    ''' Detaches every handler attached in the constructor and in Load. Without this the tab's
    ''' events would keep calling into a closed form. The instance count goes down here and up in
    ''' LadderPopup_Shown.
    ''' </summary>
    Private Sub LadderPopup_FormClosed(sender As Object, e As FormClosedEventArgs) Handles MyBase.FormClosed
        allMouseEvents.Dispose()
        RemoveHandler tb.marketLoaded, AddressOf marketChanged
        RemoveHandler tb.countDownUpdated, AddressOf updateCountDown
        RemoveHandler tb.tabClosing, AddressOf tabClosing
        RemoveHandler tb.removingFromCoupon, AddressOf removingFromCoupon
        RemoveHandler MainForm.transCountUpdated, AddressOf updateTransCountLabel

        RemoveHandler tb.pricesDisplayUpdated, AddressOf pricesUpdated
        RemoveHandler tb.refreshRaceDetailsObj.raceDetailsUpdated, AddressOf raceDetailsUpdated
        RemoveHandler tb.suspendReasonUpdated, AddressOf suspendReasonUpdated
        For Each he As ToolStripTextBox In refreshButton.DropDownItems
            RemoveHandler he.DoubleClick, AddressOf refreshRateDoubleClick
            RemoveHandler he.KeyPress, AddressOf refreshRateKeyPress
        Next
        RemoveHandler tb.refreshChanged, AddressOf refreshChanged
        tb.ladderPopUpInstances -= 1
    End Sub

    ''' <summary>
    ''' Saves the position; size is saved during edge-dragging instead.
    ''' </summary>
    Private Sub LadderPopup_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
        My.Settings.ladderPopUp_X = Me.Left
        My.Settings.ladderPopUp_Y = Me.Top
    End Sub

    ''' <summary>
    ''' Restores size, position, toolbar and label visibility from settings. A stored 0 means no
    ''' value, so it is skipped, and a stored height under 100 is raised to 100 first.
    ''' </summary>
    Private Sub LadderPopup_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        If My.Settings.ladderPopUpWidth <> 0 Then
            retainWidth = My.Settings.ladderPopUpWidth
        End If

        If My.Settings.ladderPopUpHeight <> 0 Then
            If My.Settings.ladderPopUpHeight < 100 Then
                My.Settings.ladderPopUpHeight = 100
            End If
            Me.Height = My.Settings.ladderPopUpHeight
        End If

        If My.Settings.ladderPopUp_X <> 0 Then Me.Left = My.Settings.ladderPopUp_X
        If My.Settings.ladderPopUp_Y <> 0 Then Me.Top = My.Settings.ladderPopUp_Y
        ' If the restored position puts the form off screen, both the saved and the current
        ' position go back to 0,0.
        If Not checkFormIsOnScreen(Me) Then
            My.Settings.ladderPopUp_X = 0
            My.Settings.ladderPopUp_Y = 0
            Me.Location = New Drawing.Point(0, 0)
        End If

        TitleLabel.Text = tb.currentMarket
        RefreshRate.Text = tb.refreshRate.Value.ToString
        ToolStrip1.Visible = My.Settings.showLadderPopUpToolBar
        ShowToolBarMenuItem.Checked = My.Settings.showLadderPopUpToolBar
        ' Each refresh-rate text box gets the stored rate at its position, and its Tag keeps that
        ' index so an edit can be written back to the same settings slot.
        Dim idex As Int32 = 0
        For Each he As ToolStripTextBox In refreshButton.DropDownItems
            AddHandler he.DoubleClick, AddressOf refreshRateDoubleClick
            AddHandler he.KeyPress, AddressOf refreshRateKeyPress
            he.Text = My.Settings.ladderPopUpRefreshRates(idex)
            he.Tag = idex

            idex += 1
        Next
        AddHandler tb.refreshChanged, AddressOf refreshChanged
        AutoCentreMenuItem.Checked = My.Settings.ladderAutoCentre
        ShowTransCounterMenuItem.Checked = My.Settings.ladderPopupShowTransCounter
        TransCountLabel.Visible = My.Settings.ladderPopupShowTransCounter
        updateTransCountLabel(MainForm.transCount)
        ShowOverroundMenuItem.Checked = My.Settings.showLadderPopupOverround
        BackOverroundLabel.Visible = My.Settings.showLadderPopupOverround
        LayOverroundLabel.Visible = My.Settings.showLadderPopupOverround
    End Sub

    ''' <summary>
    ''' Keeps the toolbar's rate display in step when the tab's refresh rate changes.
    ''' </summary>
    Private Sub refreshChanged(newRate As String)
        RefreshRate.Text = newRate
    End Sub

    ''' <summary>
    ''' Applies the double-clicked preset rate to the tab and stores it. If parsing or assigning the
    ''' value throws, the box reverts to its stored text.
    ''' </summary>
    Private Sub refreshRateDoubleClick(sender As Object, e As EventArgs)
        Dim ts As ToolStripTextBox = sender
        Try
            tb.refreshRate.Value = getVal(ts.Text)
            My.Settings.ladderPopUpRefreshRates(ts.Tag) = ts.Text
        Catch ex As Exception
            ts.Text = My.Settings.ladderPopUpRefreshRates(ts.Tag)
        End Try
        refreshButton.HideDropDown()
    End Sub

    ''' <summary>
    ''' Same as refreshRateDoubleClick but triggered by Enter; other keys are left to the text box.
    ''' </summary>
    Private Sub refreshRateKeyPress(sender As Object, e As KeyPressEventArgs)
        If e.KeyChar = vbCr Then
            Dim ts As ToolStripTextBox = sender
            Try
                tb.refreshRate.Value = getVal(ts.Text)
                My.Settings.ladderPopUpRefreshRates(ts.Tag) = ts.Text
            Catch ex As Exception
                ts.Text = My.Settings.ladderPopUpRefreshRates(ts.Tag)
            End Try
            refreshButton.HideDropDown()
        End If
    End Sub

    ''' <summary>
    ''' The right edge band is tested first, so a press in the bottom-right corner resizes width
    ''' only. allMouseEvents_MouseMove does the resizing.
    ''' </summary>
    Private Sub LadderPopup_MouseDown(sender As Object, e As MouseEventArgs) Handles MyBase.MouseDown
        Dim p As Drawing.Point = Me.PointToScreen(e.Location)
        If p.X >= Me.Right - 6 And p.X <= Me.Right - 1 Then
            resizeHoriz = True
            resizeHorizX = p.X
        ElseIf p.Y >= Me.Bottom - 6 And p.Y <= Me.Bottom - 1 Then
            resizeVert = True
            resizeVertY = p.Y
        End If
    End Sub

    Private Sub LadderPopup_MouseLeave(sender As Object, e As EventArgs) Handles MyBase.MouseLeave
        Me.Cursor = System.Windows.Forms.Cursors.Default
        RaiseEvent defaultCursorSet()
    End Sub

    ''' <summary>
    ''' Gives the same edge-band feedback as LadderPopup_MouseDown with a resize cursor. Elsewhere
    ''' it resets to the default cursor and raises defaultCursorSet.
    ''' </summary>
    Private Sub LadderPopup_MouseMove(sender As Object, e As MouseEventArgs) Handles MyBase.MouseMove
        Dim p As Drawing.Point = Me.PointToScreen(e.Location)
        If p.X >= Me.Right - 6 And p.X <= Me.Right - 1 Then
            Me.Cursor = System.Windows.Forms.Cursors.SizeWE

        ElseIf p.Y >= Me.Bottom - 6 And p.Y <= Me.Bottom - 1 Then
            Me.Cursor = System.Windows.Forms.Cursors.SizeNS

        Else
            Me.Cursor = System.Windows.Forms.Cursors.Default
            RaiseEvent defaultCursorSet()
        End If
    End Sub

    ''' <summary>
    ''' Draws a 1-pixel black frame; using Width-1 and Height-1 keeps the right and bottom lines
    ''' inside the form.
    ''' </summary>
    Private Sub LadderPopup_Paint(sender As Object, e As PaintEventArgs) Handles MyBase.Paint
        Dim rect As New Drawing.Rectangle(0, 0, Me.Width - 1, Me.Height - 1)
        e.Graphics.DrawRectangle(System.Drawing.Pens.Black, rect)
    End Sub

    ''' <summary>
    ''' Shares bottomPanel's width evenly among the columns and repositions each ladder. For
    ''' example, form width 905 gives bottomPanel 900, so 3 columns get width 300 at Left 0, 300 and
    ''' 600. Empty grid cells are skipped.
    ''' </summary>
    Private Sub scaleHoriz()
        Try
            bottomPanel.Width = Me.Width - 5
            Dim width As Int32 = bottomPanel.Width / colCount
            For i As Int32 = 1 To rowCount
                For j As Int32 = 1 To colCount
                    If Not IsNothing(ladders(i, j)) Then
                        ladders(i, j).Width() = width
                        ladders(i, j).Left = (j - 1) * width
                    End If
                Next
            Next
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Recomputes bottomPanel's height with the same margins as addLadders, then gives each row an
    ''' equal share and sets the rows' tops from 0.
    ''' </summary>
    Private Sub scaleVert()
        Try

            If ToolStrip1.Visible Then
                bottomPanel.Height = Me.Height - (TopPanel.Height + ToolStrip1.Height) - 7
            Else
                bottomPanel.Height = Me.Height - TopPanel.Height - 5
            End If

            Dim height As Int32 = bottomPanel.Height / rowCount
            For i As Int32 = 1 To rowCount
                For j As Int32 = 1 To colCount
                    If Not IsNothing(ladders(i, j)) Then
                        ladders(i, j).Height = height
                        ladders(i, j).Top = (i - 1) * height
                    End If
                Next
            Next
        Catch ex As Exception
        End Try
    End Sub

    Private Sub RowsUpDown_ValueChanged(sender As Object, e As EventArgs) Handles RowsUpDown.ValueChanged
        changeRowCols(False)
    End Sub

    Private Sub ColsUpDown_ValueChanged(sender As Object, e As EventArgs) Handles ColsUpDown.ValueChanged
        changeRowCols(False)

    End Sub

    ''' <summary>
    ''' Rebuilds the ladder grid. A user change (marketChanged False) saves the up-down values; a
    ''' market change (True) first resets the up-downs from settings under the guard flag. The
    ''' existing panels are then disposed and addLadders runs again.
    ''' </summary>
    Private Sub changeRowCols(marketChanged As Boolean)
        If Not ignoreRowColChange Then
            If marketChanged = False Then
                My.Settings.ladderPopUpRows = RowsUpDown.Value
                My.Settings.ladderPopColumns = ColsUpDown.Value
            Else
                ignoreRowColChange = True
                If RowsUpDown.Value <> My.Settings.ladderPopUpRows Then
                    RowsUpDown.Value = My.Settings.ladderPopUpRows
                End If
                If ColsUpDown.Value <> My.Settings.ladderPopColumns Then
                    ColsUpDown.Value = My.Settings.ladderPopColumns
                End If
                ignoreRowColChange = False
            End If

            ' Until the first addLadders has finished there is no grid to rebuild, so only the
            ' settings are saved.
            If addingLadders Then Exit Sub
            ' Controls are copied out first, because removing them while indexing
            ' bottomPanel.Controls would shift the remaining indices.
            Dim c(bottomPanel.Controls.Count - 1) As Control
            For i As Int32 = 0 To bottomPanel.Controls.Count - 1
                c(i) = bottomPanel.Controls(i)
            Next
            For i As Int32 = 0 To c.Length - 1
                bottomPanel.Controls.Remove(c(i))
                c(i).Dispose()
            Next
            Me.Controls.Remove(bottomPanel)
            addLadders(RowsUpDown.Value, ColsUpDown.Value, True)
        End If
        ' ImageIndex 1 marks the maximised state, where the new ladders must be stretched to fill
        ' the form.
        If MaximizeButton.ImageIndex = 1 Then
            scaleHoriz()
            scaleVert()
            Me.Refresh()
        End If
        ' New ladders take their auto-centre flag from the menu's current check state.
        setAutoCentreFlag()
    End Sub

    Private Sub TitleLabel_MouseClick(sender As Object, e As MouseEventArgs) Handles TitleLabel.MouseClick
        If e.Button = System.Windows.Forms.MouseButtons.Right Then
            Dim p As Drawing.Point = Me.PointToScreen(e.Location)
            showMenu(p)
        End If
    End Sub

    ''' <summary>
    ''' Same drag start as TopPanel_MouseDown, with the point converted through TopPanel.
    ''' </summary>
    Private Sub TitleLabel_MouseDown(sender As Object, e As MouseEventArgs) Handles TitleLabel.MouseDown
        dragWindow = True
        Dim p As Drawing.Point = TopPanel.PointToScreen(e.Location)
        dragX = p.X - Me.Left
        dragY = p.Y - Me.Top
    End Sub

    Private Sub TitleLabel_MouseLeave(sender As Object, e As EventArgs) Handles TitleLabel.MouseLeave
        dragWindow = False
    End Sub

    Private Sub TitleLabel_MouseMove(sender As Object, e As MouseEventArgs) Handles TitleLabel.MouseMove
        If dragWindow Then
            Dim p As Drawing.Point = TopPanel.PointToScreen(e.Location)
            Me.Left = p.X - dragX
            Me.Top = p.Y - dragY
        End If
    End Sub

    Private Sub TitleLabel_MouseUp(sender As Object, e As MouseEventArgs) Handles TitleLabel.MouseUp
        dragWindow = False
    End Sub

    ''' <summary>
    ''' Counted on Shown and uncounted in FormClosed, so the tab can see how many popups it has
    ''' open.
    ''' </summary>
    Private Sub LadderPopup_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown
        tb.ladderPopUpInstances += 1
    End Sub

    ''' <summary>
    ''' Runs when the tab loads a market. Asian markets and markets with no runners close the popup;
    ''' any other market retitles it and rebuilds the grid from the stored row and column counts.
    ''' </summary>
    Private Sub marketChanged()
        If tb.asianMarket Or tb.marketDetails.runners.Length = 0 Then
            Me.Close()
            Exit Sub
        End If

        TitleLabel.Text = tb.currentMarket
        RaceStatusLabel.Text = ""
        changeRowCols(True)
    End Sub

    ''' <summary>
    ''' A leading "-" in the tab's time-from-start text turns the countdown red; otherwise
    ''' flashCountDown picks white or blue.
    ''' </summary>
    Private Sub updateCountDown()
        If IsNothing(CountDownLabel) Then Exit Sub
        CountDownLabel.Text = tb.timeFromStart
        If Mid(tb.timeFromStart, 1, 1) = "-" Then
            CountDownLabel.ForeColor = Color.Red
        Else
            If tb.flashCountDown = False Then
                CountDownLabel.ForeColor = Color.Blue
            Else
                CountDownLabel.ForeColor = Color.White
            End If
        End If
    End Sub

    ''' <summary>
    ''' Handlers must be attached after InitializeComponent, because their targets are designer
    ''' controls. A failure is logged instead of thrown, leaving a partly wired form.
    ''' </summary>
    Public Sub New(tb_ As betfairTabPage)
        Try
            tb = tb_
            ignoreRowColChange = True
            InitializeComponent()
            AddHandler tb.marketLoaded, AddressOf marketChanged
            AddHandler tb.countDownUpdated, AddressOf updateCountDown
            AddHandler tb.tabClosing, AddressOf tabClosing
            AddHandler tb.removingFromCoupon, AddressOf removingFromCoupon
            AddHandler MainForm.transCountUpdated, AddressOf updateTransCountLabel

            AddHandler tb.pricesDisplayUpdated, AddressOf pricesUpdated
            AddHandler tb.refreshRaceDetailsObj.raceDetailsUpdated, AddressOf raceDetailsUpdated
            AddHandler tb.suspendReasonUpdated, AddressOf suspendReasonUpdated
            ' Shows the current suspend state at once instead of waiting for the next event.
            suspendReasonUpdated(tb.currentMarketId, tb.suspendReason)
            LiveStreamButton.Visible = Not tb.historicMarket

        Catch ex As Exception
            logDiagnostic(tb, "Error creating ladder popup:" + ex.ToString, Nothing)
        End Try
    End Sub
    ''' <summary>
    ''' Refreshes the hedge amount, the back and lay book percentages and the total matched. Each
    ''' label is written only when its text differs, so unchanged values cause no repaint.
    ''' </summary>
    Private Sub pricesUpdated(_tb As betfairTabPage)
        Try
            Dim ts As String = Format(tb.refreshBetsObj.marketHedgeAmount, "0.00")
            If MarketHedgeLabel.Text <> ts Then
                MarketHedgeLabel.Text = ts
                ' Zero or above shows green and below zero red. The border appears only while the
                ' market can be hedged; clicking the label then places the hedge.
                If tb.refreshBetsObj.marketHedgeAmount >= 0 Then
                    MarketHedgeLabel.ForeColor = Color.Green
                Else
                    MarketHedgeLabel.ForeColor = Color.Red
                End If
            End If

            If tb.refreshBetsObj.marketCanHedge And MarketHedgeLabel.BorderStyle <> BorderStyle.FixedSingle Then
                MarketHedgeLabel.BorderStyle = BorderStyle.FixedSingle
            End If
            If Not tb.refreshBetsObj.marketCanHedge And MarketHedgeLabel.BorderStyle <> BorderStyle.None Then
                MarketHedgeLabel.BorderStyle = BorderStyle.None
            End If

            Dim bol As String = FormatNumber(tb.backBookPerc, 2) & "%"
            Dim lol As String = FormatNumber(tb.layBookPerc, 2) & "%"

            If BackOverroundLabel.Text <> bol Then
                BackOverroundLabel.Text = bol
            End If
            If LayOverroundLabel.Text <> lol Then
                LayOverroundLabel.Text = lol
            End If
            If TotalMarketMatchedLabel.Text <> tb.totalMatchedLabel.Text Then
                TotalMarketMatchedLabel.Text = tb.totalMatchedLabel.Text
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Ignores events for other markets. A non-empty going is stored on the event and shown in
    ''' brackets after the status, for example "Off" and "Good" give "Off (Good)". When race status
    ''' is not to be shown, the label is cleared and shrunk to width 1.
    ''' </summary>
    Private Sub raceDetailsUpdated(marketId As String, status As String, going As String)
        Dim raceStatusAvailable As Boolean = True
        Try

            If marketId = tb.currentMarketId Then
                If going <> "" Then
                    tb.currentMarketNode.bfEvent.going = going
                End If
                If tb.raceStatusAvailable And raceStatusAvailable And My.Settings.displayRaceStatus Then
                    If RaceStatusLabel.Width <> 300 Then
                        RaceStatusLabel.Width = 300
                    End If

                    If tb.currentMarketNode.bfEvent.going <> "" Then
                        status += " (" + tb.currentMarketNode.bfEvent.going + ")"
                    End If
                Else
                    status = ""
                    RaceStatusLabel.Width = 1
                End If


                If RaceStatusLabel.Text <> status Then
                    RaceStatusLabel.Text = status
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Sizes the label to the measured text plus 20 pixels. A non-empty reason shows white on red;
    ''' the label's own colours are saved the first time, with Color.Empty meaning nothing is saved,
    ''' and restored when the reason becomes empty.
    ''' </summary>
    Private Sub suspendReasonUpdated(marketId As String, reason As String)
        Try
            If Not marketId = tb.currentMarketId Then Exit Sub
            Dim g As Graphics = Me.CreateGraphics()
            Dim s As SizeF = g.MeasureString(reason, RaceStatusLabel.Font)
            g.Dispose()
            RaceStatusLabel.Width = s.Width + 20
            RaceStatusLabel.Text = reason
            If reason <> "" Then
                If raceStatusLabelBackColorSave = Color.Empty Then
                    raceStatusLabelBackColorSave = RaceStatusLabel.BackColor
                    raceStatusLabelForeColorSave = RaceStatusLabel.ForeColor
                End If
                RaceStatusLabel.BackColor = Color.Red
                RaceStatusLabel.ForeColor = Color.White

            Else
                If raceStatusLabelBackColorSave <> Color.Empty Then
                    RaceStatusLabel.BackColor = raceStatusLabelBackColorSave
                    RaceStatusLabel.ForeColor = raceStatusLabelForeColorSave
                    raceStatusLabelBackColorSave = Color.Empty
                    raceStatusLabelForeColorSave = Color.Empty
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Both tab events close the popup, and FormClosed then detaches its handlers.
    ''' </summary>
    Private Sub tabClosing()
        Me.Close()
    End Sub

    Private Sub removingFromCoupon()
        Me.Close()
    End Sub

    ''' <summary>
    ''' Re-centres every ladder's prices; relies on bottomPanel holding only LadderPanels.
    ''' </summary>
    Private Sub CentreLaddersButton_Click(sender As Object, e As EventArgs) Handles CentreLaddersButton.Click
        For i As Int32 = 0 To bottomPanel.Controls.Count - 1
            DirectCast(bottomPanel.Controls(i), LadderPanel).lGrid.centerPricesInLadder(0)
        Next
    End Sub

    ''' <summary>
    ''' Cancels the tab's unmatched bets with the same arguments the menu handler below uses.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        tb.cancelUnmatched(False, "", "", True)
    End Sub
    Private Sub CancelUnmatchedToolStripMenuItem_Click(sender As Object, e As EventArgs)
        tb.cancelUnmatched(False, "", "", True)
    End Sub

    ''' <summary>
    ''' The button's image index doubles as the maximised flag read by changeRowCols and
    ''' allMouseEvents_MouseMove, so it must change together with WindowState.
    ''' </summary>
    Private Sub MaximizeButton_Click(sender As Object, e As EventArgs) Handles MaximizeButton.Click
        If MaximizeButton.ImageIndex = 0 Then
            Me.WindowState = FormWindowState.Maximized
            MaximizeButton.ImageIndex = 1
        Else
            Me.WindowState = FormWindowState.Normal
            MaximizeButton.ImageIndex = 0
        End If
        scaleHoriz()
        scaleVert()
        Me.Refresh()
    End Sub

    Private Sub TitleLabel_TextChanged(sender As Object, e As EventArgs) Handles TitleLabel.TextChanged
        Me.Text = TitleLabel.Text
    End Sub

    ''' <summary>
    ''' Val turns the menu item's index Tag back into the list selection.
    ''' </summary>
    Private Sub QuickPickMenuItem_DropDownItemClicked(sender As Object, e As ToolStripItemClickedEventArgs) Handles QuickPickMenuItem.DropDownItemClicked
        tb.quickPickList.selecIndex = Val(e.ClickedItem.Tag)
    End Sub

    Private Sub CountDownLabel_MouseClick(sender As Object, e As MouseEventArgs) Handles CountDownLabel.MouseClick
        If e.Button = System.Windows.Forms.MouseButtons.Right Then
            Dim p As Drawing.Point = Me.PointToScreen(e.Location)
            showMenu(p)
        End If
    End Sub

    ''' <summary>
    ''' Checks and selects the entry for the current selection; -1 means nothing selected. This
    ''' relies on showMenu having just rebuilt the items in list order.
    ''' </summary>
    Private Sub QuickPickMenuItem_DropDownOpened(sender As Object, e As EventArgs) Handles QuickPickMenuItem.DropDownOpened
        If Not tb.quickPickList.selecIndex = -1 Then
            QuickPickMenuItem.DropDownItems(tb.quickPickList.selecIndex).Select()
            DirectCast(QuickPickMenuItem.DropDownItems(tb.quickPickList.selecIndex), ToolStripMenuItem).Checked = True
        End If
    End Sub

    Private Sub LadderPopup_SizeChanged(sender As Object, e As EventArgs) Handles MyBase.SizeChanged
        ToolStrip1.Width = Me.Width - 2
    End Sub

    Private Sub ShowToolBarMenuItem_Click(sender As Object, e As EventArgs) Handles ShowToolBarMenuItem.Click
        ShowToolBarMenuItem.Checked = Not ShowToolBarMenuItem.Checked
        My.Settings.showLadderPopUpToolBar = ShowToolBarMenuItem.Checked
        ToolStrip1.Visible = My.Settings.showLadderPopUpToolBar
    End Sub

    ''' <summary>
    ''' Moves bottomPanel under the toolbar or up against the header, then resizes the rows to the
    ''' new space.
    ''' </summary>
    Private Sub ToolStrip1_VisibleChanged(sender As Object, e As EventArgs) Handles ToolStrip1.VisibleChanged
        If ToolStrip1.Visible Then
            bottomPanel.Top = ToolStrip1.Bottom + 1
            bottomPanel.Height = Me.Height - (TopPanel.Height + ToolStrip1.Height) - 7
        Else
            bottomPanel.Top = TopPanel.Bottom + 1
            bottomPanel.Height = Me.Height - TopPanel.Height - 5
        End If
        scaleVert()
    End Sub
    ''' <summary>
    ''' Copies the menu's check state to every ladder grid.
    ''' </summary>
    Private Sub setAutoCentreFlag()
        For i As Int32 = 0 To bottomPanel.Controls.Count - 1
            DirectCast(bottomPanel.Controls(i), LadderPanel).lGrid.ladderAutoCentre = AutoCentreMenuItem.Checked
        Next
    End Sub
    Private Sub AutoCentreMenuItem_Click(sender As Object, e As EventArgs) Handles AutoCentreMenuItem.Click
        AutoCentreMenuItem.Checked = Not AutoCentreMenuItem.Checked
        setAutoCentreFlag()
    End Sub
    ''' <summary>
    ''' Does the edge resizing that LadderPopup_MouseDown starts, and does nothing while maximised.
    ''' Width tracks the cursor plus 3 pixels, and width per column is saved; for example, Width 905
    ''' over 3 columns stores 302. Any move without the left button held ends both resize modes.
    ''' </summary>
    Private Sub allMouseEvents_MouseMove(sender As Object, e As MouseEventArgs) Handles allMouseEvents.MouseMove
        Try
            If MaximizeButton.ImageIndex = 1 Then Exit Sub
            Dim p As Drawing.Point = System.Windows.Forms.Cursor.Position
            If resizeHoriz And System.Windows.Forms.Control.MouseButtons = System.Windows.Forms.MouseButtons.Left Then
                Me.Cursor = System.Windows.Forms.Cursors.SizeWE
                Me.Width = p.X - Me.Left + 3
                retainWidth = Me.Width / colCount
                My.Settings.ladderPopUpWidth = Me.Width / colCount
                scaleHoriz()
                Me.Refresh()
            ElseIf resizeVert And System.Windows.Forms.Control.MouseButtons = System.Windows.Forms.MouseButtons.Left Then
                Me.Cursor = System.Windows.Forms.Cursors.SizeNS
                Me.Height = p.Y - Me.Top + 3
                My.Settings.ladderPopUpHeight = Me.Height
                scaleVert()
                Me.Refresh()
            Else
                If Not Me.Cursor = System.Windows.Forms.Cursors.Default Then
                    Me.Cursor = System.Windows.Forms.Cursors.Default
                End If
                RaiseEvent defaultCursorSet()
                resizeHoriz = False
                resizeVert = False
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' A third drag handle, identical to the TitleLabel handlers.
    ''' </summary>
    Private Sub CountDownLabel_MouseDown(sender As Object, e As MouseEventArgs) Handles CountDownLabel.MouseDown
        dragWindow = True
        Dim p As Drawing.Point = TopPanel.PointToScreen(e.Location)
        dragX = p.X - Me.Left
        dragY = p.Y - Me.Top
    End Sub

    Private Sub CountDownLabel_MouseLeave(sender As Object, e As EventArgs) Handles CountDownLabel.MouseLeave
        dragWindow = False
    End Sub

    Private Sub CountDownLabel_MouseMove(sender As Object, e As MouseEventArgs) Handles CountDownLabel.MouseMove
        If dragWindow Then
            Dim p As Drawing.Point = TopPanel.PointToScreen(e.Location)
            Me.Left = p.X - dragX
            Me.Top = p.Y - dragY
        End If
    End Sub

    Private Sub CountDownLabel_MouseUp(sender As Object, e As MouseEventArgs) Handles CountDownLabel.MouseUp
        dragWindow = False
    End Sub

    Private Sub LiveStreamButton_Click(sender As Object, e As EventArgs) Handles LiveStreamButton.Click
        showLiveStream(tb)
    End Sub

    ''' <summary>
    ''' The live video of tab tb's market, as the settings choose to show it; the tab's own live
    ''' stream button shows it the same way.
    ''' </summary>
    Friend Shared Sub showLiveStream(ByVal tb As betfairTabPage)
        Try
            If My.Settings.displayLiveVideoPopUpFromChromeBrowser Then
                Dim blv As New BetfairLiveVideoChromePopUp
                blv.showBetfairVideoPopUpDefaultBrowser(tb)
            ElseIf My.Settings.externalBetfairLiveStreamForm Then
                Dim blv As New LaunchExternalLiveStream(tb)
            Else
                Dim bst As New BetfairLiveStream.LiveStreamForm
                bst.Show()
                bst.showVideo(My.Settings.liveVideoZoomFactor, My.Settings.liveVideoScrollBars, tb.currentMarketNode.bfEvent.eventId, tb.currentMarketNode.bfEvent.parentId, tb.marketDetails.eventTypeId, tb.currentMarket)
            End If

        Catch ex As Exception
            logDiagnostic(Nothing, ex.ToString, Nothing)
        End Try
    End Sub

    Private Sub ChartsButton_Click(sender As Object, e As EventArgs) Handles ChartsButton.Click
        showCharts(tb, ladders, rowCount, colCount)
    End Sub

    ''' <summary>
    ''' The price charts of all the runners of tab tb's market: first those of the ladders (rowCount
    ''' by colCount from 1), then the others; the tab's charts button passes no ladders.
    ''' </summary>
    Friend Shared Sub showCharts(ByVal tb As betfairTabPage, ByVal ladders(,) As LadderPanel, ByVal rowCount As Int32, ByVal colCount As Int32)
        Try
            ' The event type id picks the sport text; "horseracing" stays for any id not listed, 3
            ' included.
            Dim sport As String = "horseracing"
            Select Case tb.marketDetails.eventTypeId
                Case 1
                    sport = "soccer"
                Case 2
                    sport = "tennis"
                Case 4
                    sport = "cricket"
                Case 4339
                    sport = "greyhound"
                Case 6422
                    sport = "snooker"
                Case 3
            End Select
            Dim hc As New HistoricalCharts

            ' Keys are the selection ids already listed from ladders, so the second loop adds only
            ' the runners missing from them.
            Dim dic As New Hashtable
            Dim runnerArray(tb.marketDetails.runners.Length - 1) As String
            Dim idex As Int32 = -1
            Dim runnerString As String = ""
            For i As Int32 = 1 To rowCount
                For j As Int32 = 1 To colCount
                    If Not IsNothing(ladders(i, j)) Then
                        Dim l As LadderPanel = ladders(i, j)
                        idex += 1
                        runnerArray(idex) = l.lGrid.selecId
                        dic.Add(runnerArray(idex), runnerArray(idex))
                    End If
                Next
            Next

            'Add any other runners not included above
            For i As Int32 = 0 To tb.marketDetails.runners.Length - 1
                If Not dic.ContainsKey(tb.marketDetails.runners(i).selectionId.ToString) Then
                    idex += 1
                    runnerArray(idex) = tb.marketDetails.runners(i).selectionId.ToString
                End If
            Next

            For i As Int32 = 0 To runnerArray.Length - 1
                runnerString = runnerString + runnerArray(i)
                If i < runnerArray.Length - 1 Then runnerString += ","
            Next

            ' Historic markets use the historical chart page and also pass inPlay and sport; live
            ' markets pass only the market id and order.
            If tb.historicMarket Then
                hc.startUrl = "https://www.charts-vendor.example/bfcharts/historical_chart_all_runners.vbhtml?marketId=" & tb.currentMarketId & "&order=" + runnerString + "&inPlay=1&sport=" & sport
                hc.historicMarkets = True
            Else
                hc.startUrl = "https://www.charts-vendor.example/bfcharts/current_chart_all_runners.vbhtml?marketId=" & tb.currentMarketId & "&order=" + runnerString
            End If

            hc.isChartsPopUp = True
            hc.Text = tb.currentMarket
            hc.Show()

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' The label is green below 4500, orange from 4500 to 4999 and red from 5000.
    ''' </summary>
    Private Sub updateTransCountLabel(count As Int32)
        TransCountLabel.Text = "Trans:" + count.ToString
        If count < 4500 Then TransCountLabel.ForeColor = Color.Green
        If count >= 4500 And count < 5000 Then TransCountLabel.ForeColor = Color.Orange
        If count >= 5000 Then TransCountLabel.ForeColor = Color.Red
    End Sub


    ''' <summary>
    ''' Toggles the counter in settings and the menu check together, so the choice carries over to
    ''' later popups.
    ''' </summary>
    Private Sub ShowTransCounterMenuItem_Click(sender As Object, e As EventArgs) Handles ShowTransCounterMenuItem.Click
        My.Settings.ladderPopupShowTransCounter = Not My.Settings.ladderPopupShowTransCounter
        ShowTransCounterMenuItem.Checked = My.Settings.ladderPopupShowTransCounter
        TransCountLabel.Visible = My.Settings.ladderPopupShowTransCounter

    End Sub
    ''' <summary>
    ''' Clicking the hedge label hedges all bets through the tab.
    ''' </summary>
    Private Sub MarketHedgeLabel_Click(sender As Object, e As EventArgs) Handles MarketHedgeLabel.Click
        tb.placeLadderHedgeAllBets()

    End Sub

    ''' <summary>
    ''' Shows or hides both overround labels together and saves the choice.
    ''' </summary>
    Private Sub ShowOverroundMenuItem_Click(sender As Object, e As EventArgs) Handles ShowOverroundMenuItem.Click
        My.Settings.showLadderPopupOverround = Not My.Settings.showLadderPopupOverround
        ShowOverroundMenuItem.Checked = My.Settings.showLadderPopupOverround
        BackOverroundLabel.Visible = My.Settings.showLadderPopupOverround
        LayOverroundLabel.Visible = My.Settings.showLadderPopupOverround
    End Sub
End Class
