' Shows events and markets in a custom tree inside a scrollable panel and opens the clicked market
' in the selected tab page. A left click on a market node starts a background thread that calls
' bf.getMarket once a second until it succeeds or is cancelled. Meanwhile a 10 ms timer moves the
' loading gif one frame and repaints the tree. When the load succeeds, goMarket runs on the UI
' thread. Mouse and expand handlers coordinate through MainForm flags: MouseDown clears
' ignoreTreeMouseUp, BeforeExpand or BeforeCollapse sets it, and MouseUp then swallows that one
' release.
Imports System.Threading
Imports JSON
Imports System.Web
Imports Microsoft.Web.WebView2.Core
Imports System.Math
Imports System.Data.SqlClient
Imports Newtonsoft.Json.Linq
Imports System.Threading.Timer
Imports System.Drawing.Imaging
Public Class SelectMarketTreeForm
    ''' <summary>
    ''' Shared by every load thread this form starts.
    ''' </summary>
    Dim bf As New BetfairAPI(True)
    Public WithEvents selectMarketTree As MyTreeView
    ''' <summary>
    ''' The node whose load started most recently; MouseUp cancels it when a different market is
    ''' clicked, so the older thread throws its result away.
    ''' </summary>
    Dim prevLoadingNode As eventTreeNode
    Dim scrollablePanel As New CustomScrollablePanel()


    Private Sub SelectMarketTreeForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' The tree is built here and assigned to the WithEvents field, which attaches the Handles
        ' methods below.
        selectMarketTree = New MyTreeView()
        Controls.Add(scrollablePanel)
        scrollablePanel.Dock = DockStyle.Fill
        scrollablePanel.ContentControl = selectMarketTree

        selectMarketTree.loadingGif = My.Resources.spinning_loading
        Dim dimension As New FrameDimension(selectMarketTree.loadingGif.FrameDimensionsList(0))
        ' loadingProgressCallBack wraps gifFrameIndex at this count, so a 12-frame gif cycles
        ' through indexes 0 to 11.
        selectMarketTree.gifFrameCount = selectMarketTree.loadingGif.GetFrameCount(dimension)

    End Sub


    Public Sub updateScrollBar()
        scrollablePanel.UpdateScrollBar()
    End Sub

    Private Sub selectMarketTree_AfterSelect(sender As Object, e As TreeViewEventArgs) Handles selectMarketTree.AfterSelect
        ' Cleared on select, focus and mouse move; MouseUp later copies mySelectedNode into
        ' MainForm.lastSelectedNode.
        selectMarketTree.mySelectedNode = Nothing
    End Sub

    Private Sub selectMarketTree_BeforeCollapse(sender As Object, e As TreeViewCancelEventArgs) Handles selectMarketTree.BeforeCollapse
        Try
            If MainForm.ignoreMarketTreeExpand Then Exit Sub
            MainForm.ignoreTreeMouseUp = True 'without this market tree will collapse and the node will become selected

        Catch ex As Exception

        End Try
    End Sub

    Private Sub selectMarketTree_BeforeExpand(sender As Object, e As TreeViewCancelEventArgs) Handles selectMarketTree.BeforeExpand
        Try
            If MainForm.ignoreMarketTreeExpand Then Exit Sub
            ' Set after MouseDown has cleared it, so the MouseUp that ends a plus/minus click is
            ' swallowed and does not also open a market.
            MainForm.ignoreTreeMouseUp = True
        Catch ex As Exception

        End Try
    End Sub


    Private Sub selectMarketTree_GotFocus(sender As Object, e As EventArgs) Handles selectMarketTree.GotFocus

        selectMarketTree.mySelectedNode = Nothing

    End Sub

    Private Sub selectMarketTree_ItemDrag(sender As Object, e As ItemDragEventArgs) Handles selectMarketTree.ItemDrag
        selectMarketTree.DoDragDrop(e.Item, DragDropEffects.Copy)
    End Sub

    Private Sub selectMarketTree_KeyUp(sender As Object, e As KeyEventArgs) Handles selectMarketTree.KeyUp
        ' The poker page is not a betfairTabPage, so the conversion on the next line would throw
        ' there.
        If MainForm.TabControl1.SelectedTab.Name <> "PokerTabPage" Then
            Dim pg As betfairTabPage = MainForm.TabControl1.SelectedTab
            Try
                'Select quick pick
                If e.KeyValue = Keys.Q And e.Alt = False Then
                    If IsNothing(pg.eventStart) Then Exit Sub
                    If pg.quickPickList.FindStringExact(pg.currentMarketNode.ToString) <> -1 Then Exit Sub 'already quickpicked
                    pg.quickPickList.addMarket(pg.checkStartTime(pg.currentMarketNode))
                    pg.sortQuickPickList()
                End If

            Catch ex As Exception

            End Try

        End If


    End Sub

    Private Sub selectMarketTree_MouseDown(sender As Object, e As MouseEventArgs) Handles selectMarketTree.MouseDown
        'https://stackoverflow.com/questions/41195723/how-can-differentiate-click-and-resize-of-treenode-in-wpf
        'problem of node deselecting on resize of market
        'above solution doesnt work
        Try
            ' Each press starts unflagged; only an expand or collapse during this click sets the
            ' flag again.
            MainForm.ignoreTreeMouseUp = False
            If e.Button = Windows.Forms.MouseButtons.Right Then
                ' Over empty space GetNodeAt returns Nothing, and the exception is caught, which
                ' leaves newTabNode unchanged.
                MainForm.newTabNode = selectMarketTree.GetNodeAt(e.X, e.Y).Tag
            End If

        Catch ex As Exception

        End Try


    End Sub

    Private Sub selectMarketTree_MouseEnter(sender As Object, e As EventArgs) Handles selectMarketTree.MouseEnter
        Dim pg As betfairTabPage = MainForm.TabControl1.SelectedTab
        ' The filter is active only while the pointer is over the tree; MouseLeave removes it.
        RedirectMessageFilter.AddMessageFilter(selectMarketTree.Handle)
    End Sub

    Private Sub selectMarketTree_MouseLeave(sender As Object, e As EventArgs) Handles selectMarketTree.MouseLeave
        Dim pg As betfairTabPage = MainForm.TabControl1.SelectedTab
        RedirectMessageFilter.RemoveMessageFilter()
    End Sub

    Private Sub selectMarketTree_MouseMove(sender As Object, e As MouseEventArgs) Handles selectMarketTree.MouseMove

        selectMarketTree.mySelectedNode = Nothing

    End Sub

    Private Sub selectMarketTree_MouseUp(sender As Object, e As MouseEventArgs) Handles selectMarketTree.MouseUp
        If MainForm.ignoreTreeMouseUp Then
            ' The swallow lasts for one release only, so the next click is handled normally.
            MainForm.ignoreTreeMouseUp = False
            Exit Sub
        End If

        Dim pg As betfairTabPage = MainForm.TabControl1.SelectedTab
        'https://stackoverflow.com/questions/41195723/how-can-differentiate-click-and-resize-of-treenode-in-wpf
        'problem of node deselecting on resize of market
        'above solution doesnt work
        Dim nd As TreeNode
        nd = selectMarketTree.GetNodeAt(e.X, e.Y)
        If nd Is Nothing Then Exit Sub

        ' Recorded for both buttons before the branch, so a right-click also updates newTabNode.
        MainForm.newTabNode = nd.Tag

        If e.Button = Windows.Forms.MouseButtons.Right Then

        Else
            'if market has not expanded and you try to expand, then will create a new pg, updates mouse up event later if goMarket changes, apart from inplayTab which appears behind previous selected tab
            Try

                If MainForm.ignoreMarketTreeExpand Then Exit Sub
                If MainForm.ignoreMarketSelect Then
                    ' A one-shot skip: it is used up by this release.
                    MainForm.ignoreMarketSelect = False
                    Exit Sub
                End If

                ' Poker entries are recognised by their Tag text and only switch to the poker tab.
                If MainForm.newTabNode.Tag = "Standard Poker" Or MainForm.newTabNode.Tag = "Turbo Poker" Then
                    If MainForm.newTabNode.Tag = "Standard Poker" Then

                    Else

                    End If
                    MainForm.TabControl1.SelectTab("PokerTabPage")
                Else
                    ' eventNode or market node
                    Dim ame As eventTreeNode = MainForm.newTabNode
                    ' A node without a start time is an event parent, and clicking it toggles
                    ' expansion instead of loading anything.
                    If IsNothing(ame.bfEvent.startTime) Then
                        'eventnode parent
                        If Not nd.IsExpanded Then
                            nd.Expand()
                        Else
                            nd.Collapse()
                        End If

                        ' Expand and Collapse fire BeforeExpand or BeforeCollapse, which set the
                        ' flag; without this reset the next real click would be swallowed.
                        MainForm.ignoreTreeMouseUp = False
                    Else
                        'market element
                        If ame.bfEvent.eventId = 0 Then
                            'space between next element in group
                            Exit Sub
                        End If

                        ' Stops the previous node's spinner and makes its retry loop give up, so
                        ' only the latest click opens a market. A second click on a node still
                        ' loading is ignored.
                        If prevLoadingNode Is ame AndAlso ame.loading Then Exit Sub
                        If Not IsNothing(prevLoadingNode) Then
                            ' The in-flight getMarket call is not interrupted; the old thread sees
                            ' cancelLoad only after that call returns.
                            prevLoadingNode.loadingProgressTimer.Dispose()
                            prevLoadingNode.loading = False
                            prevLoadingNode.cancelLoad = True
                        End If

                        ' Cleared in case an earlier click had cancelled this same node.
                        ame.cancelLoad = False
                        prevLoadingNode = ame
                        Dim loadMarket_thread As Thread = Nothing
                        ' A background thread does not keep the process alive on exit.
                        loadMarket_thread = New Thread(AddressOf loadMarketThread) With {.IsBackground = True}
                        loadMarket_thread.Start(ame)


                    End If

                End If


                ' Reached only on paths that did not exit early; Refresh draws the spinner
                ' straight away.
                MainForm.lastSelectedNode = selectMarketTree.mySelectedNode
                selectMarketTree.Refresh()


            Catch ex As Exception


            End Try



        End If

    End Sub

    ''' <summary>
    ''' Runs on the worker thread, so every UI access goes through MainForm.Invoke.
    ''' </summary>
    Private Sub loadMarketThread(nde As eventTreeNode)

        Try
            selectMarketTree.gifFrameIndex = 0

            ' Due time 0 and period 10 ms; the callback runs on timer threads, not on the UI
            ' thread.
            nde.loadingProgressTimer = New Threading.Timer(AddressOf loadingProgressCallBack, Nothing, 0, 10)
            nde.loading = True
            ' Cleared so that a response from an earlier load is never reused.
            nde.marketResp = Nothing

            Dim response As Boolean = loadMarketBackground(nde)

            nde.loading = False
            nde.loadingProgressTimer.Dispose()

            ' A cancelled load exits before goMarket, and the Finally block still clears the flags
            ' and removes the spinner.
            If nde.cancelLoad Then
                nde.cancelLoad = False
                Exit Sub
            End If

            MainForm.Invoke(Sub() selectMarketTree.Invalidate())
            If response Then

                ' The tab is read when loading finishes, so the market opens in whichever tab is
                ' selected then, not the one selected at click time.
                Dim pg As betfairTabPage = MainForm.Invoke(Function() MainForm.TabControl1.SelectedTab)
                MainForm.Invoke(Sub() pg.goMarket(nde, True, False, False, nde.marketResp))

            End If


        Catch ex As Exception
            ' Covers an exception thrown before the normal Dispose after the load.
            If Not IsNothing(nde.loadingProgressTimer) Then nde.loadingProgressTimer.Dispose()

        Finally

            ' Runs on every path, including the cancelled exit.
            nde.cancelLoad = False
            nde.loading = False
            MainForm.Invoke(Sub() selectMarketTree.Invalidate()) 'if market loading gets cancelled then remove the loading gif
        End Try
    End Sub


    ''' <summary>
    ''' Returns True only when getMarket gives errorCode 0; a missing node or event, a cancel, or an
    ''' exception returns False. There is no attempt limit. Only attempts after the first are
    ''' logged: fail, fail, succeed logs the second failure and then "Took 3 attempts".
    ''' </summary>
    Private Function loadMarketBackground(ByVal nde As eventTreeNode) As Boolean

        Try

            Dim returnVal As GetMarketResp = Nothing
            Dim _attempts As Integer
            Do While True
                returnVal = Nothing
                If IsNothing(nde) Then
                    Return False
                End If
                nde.marketResp = Nothing
                If IsNothing(nde.bfEvent) Then
                    'event has not loaded yet
                    nde.marketResp = Nothing
                    Return False
                End If


                _attempts += 1
                returnVal = bf.getMarket(nde.bfEvent.eventId, "en", False, 5000)
                If Not IsNothing(returnVal) Then
                    If returnVal.errorCode = 0 Then
                        nde.marketResp = returnVal
                        If _attempts > 1 Then
                            Module1.logDiagnostic(Nothing, $"Market loaded. Market id:{nde.bfEvent.eventId}. Took {_attempts} attempts.", Nothing)
                        End If
                        Return True

                    Else
                        If _attempts > 1 Then
                            Module1.logDiagnostic(Nothing, $"Market load failed. Market id:{nde.bfEvent.eventId} Error code:{returnVal.errorCode}", Nothing)
                        End If

                    End If
                Else
                    If _attempts > 1 Then
                        Module1.logDiagnostic(Nothing, $"Market load failed. response is nothing. Market id:{nde.bfEvent.eventId}", Nothing)
                    End If

                End If


                ' Checked only after a failed attempt; a success returns True even if cancelled,
                ' and loadMarketThread then checks cancelLoad itself.
                If nde.cancelLoad Then
                    'treenode selection has changed before market had loaded
                    nde.marketResp = Nothing
                    Return False
                End If


                ' One-second gap between attempts.
                Thread.Sleep(1000)
            Loop

        Catch ex As Exception

        End Try

    End Function


    Private Sub loadingProgressCallBack(ByVal state As Object)

        'https://stackoverflow.com/questions/3963422/forcing-a-treeview-in-net-to-redraw-repaint

        Try


            ' The repaint comes before the increment, so each tick draws the current frame and
            ' then advances it.
            MainForm.Invoke(Sub() selectMarketTree.Invalidate())

            Dim nextFrame As Integer = selectMarketTree.gifFrameIndex + 1
            ' With 8 frames, index 7 becomes 8 and wraps to 0.
            If nextFrame >= selectMarketTree.gifFrameCount Then
                nextFrame = 0
            End If
            selectMarketTree.gifFrameIndex = nextFrame

        Catch ex As Exception

        End Try
    End Sub

End Class
