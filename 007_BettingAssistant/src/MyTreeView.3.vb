' Extends the market tree view with owner-drawn nodes, a right-click menu and coupon loading.
' getCouponEvents downloads a coupon page and maps each market id found in it to an existing tree
' node. DrawNode paints each node with a gradient derived from the configured back colour and
' records its bounds in nodeRects. The context menu is rebuilt on every popup and acts on
' MainForm.newTabNode; from it the user can open a market in a new tab, add markets to a coupon,
' or open, edit and delete custom coupons kept in a '#' and '|' delimited setting. loadCoupon
' hands the chosen nodes to a CouponLoader on a background thread, which adds each market back on
' the UI thread through Invoke, while the tab's couponIsLoading flag blocks overlapping loads.
Imports System.IO
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging
Imports System.Web
Imports System.Threading
Imports Betting_Assistant.Competition
Imports System.Windows.Forms.AxHost
Imports System.Data.SqlClient
Partial Public Class MyTreeView
    Inherits TreeView

    ''' <summary>
    ''' Drawn 15 px to the left of an in-play node's text box when shaded drawing is on; DrawNode
    ''' shifts the box right by the same 15 px to make room for it.
    ''' </summary>
    Private inPlayIcon As Image
    ''' <summary>
    ''' Holds every item that addCustomCouponMenuItems appended, so the next popup can remove
    ''' exactly those and keep the four fixed items.
    ''' </summary>
    Private customMenuItems As ArrayList
    Public loadingGif As Image
    ''' <summary>
    ''' DrawNode only selects this frame of loadingGif before drawing it; advancing the index is
    ''' left to the caller.
    ''' </summary>
    Public gifFrameIndex As Integer
    ''' <summary>
    ''' Maps "path|text" to the bounds a node was last drawn in; each redraw replaces the earlier
    ''' entry for that key.
    ''' </summary>
    Private nodeRects As Hashtable
#Region "get coupon events"
    ''' <summary>
    ''' Scans the page for each "p.m_M(" marker and takes the text up to the next comma as a market
    ''' id, e.g. "p.m_M(12345,..." yields "12345". Returns Nothing when the page is empty, when no
    ''' id resolves to a node, or on any exception.
    ''' </summary>
    Public Function getCouponEvents(ByVal couponId As String, ByVal ausMarket As Boolean) As eventTreeNode()

        Try
            Dim content As String
            If ausMarket = False Then
                content = MainForm.bfWeb.getPage("http://uk.site.sports.betfair.com/betting/LoadCouponDataAction.do?ci=" & couponId, False, 60000, "sports.betfair.com")
            Else
                content = MainForm.bfWeb.getPage("http://au.site.sports.betfair.com/betting/LoadCouponDataAction.do?ci=" & couponId, False, 60000, "sports.betfair.com")
            End If
            Dim eventNodes As eventTreeNode() = Nothing
            ' eventCounter starts at -1 to mean "no nodes yet"; each hit grows the array by one
            ' with ReDim Preserve, so the array is Nothing until the first match.
            Dim eventCounter As Integer = -1
            Dim prevIx As Integer = 1

            If content <> "" Then
                Do
                    ' InStr is 1-based and returns 0 once no marker is left, which ends the loop.
                    prevIx = InStr(prevIx, content, "p.m_M(")
                    If prevIx <> 0 Then
                        ' Skips the six characters of "p.m_M(" so prevIx points at the first digit
                        ' of the id.
                        prevIx = prevIx + 6
                        ' When no comma follows, tmpIx is 0 and the Mid length turns negative,
                        ' which throws; the catch then returns Nothing for the whole coupon.
                        Dim tmpIx As Integer = InStr(prevIx, content, ",")
                        Dim marketId As String = Mid(content, prevIx, tmpIx - prevIx)

                        ' Val reads only the leading digits; ids that the lookup cannot resolve
                        ' come back as Nothing and are skipped.
                        Dim newNode As eventTreeNode = getNodeByMarketId(CInt(Val(marketId)), True)
                        If Not IsNothing(newNode) Then
                            eventCounter = eventCounter + 1
                            ReDim Preserve eventNodes(eventCounter)
                            eventNodes(eventCounter) = newNode
                        End If
                    End If
                Loop While prevIx <> 0
            End If
            Return eventNodes
        Catch ex As Exception
            Return Nothing
        End Try
    End Function
#End Region

#Region "draw node"
    ''' <summary>
    ''' Builds a vertical gradient from the tree's back colour. If all three channels are 50 or less
    ''' the colours are lightened, otherwise darkened; highlighted nodes use offsets 100 and 160,
    ''' others 20 and 80, each clamped to 0..255. Example: (30,30,30) not highlighted runs from
    ''' (50,50,50) to (110,110,110), highlighted from (130,130,130) to (190,190,190). The caller
    ''' owns the brush and must dispose it.
    ''' </summary>
    Private Function getGradientBrush(ByVal rect As Rectangle, ByVal hilited As Boolean) As LinearGradientBrush
        Dim dR As Integer = My.Settings.marketTreeBackColor.R
        Dim dG As Integer = My.Settings.marketTreeBackColor.G
        Dim dB As Integer = My.Settings.marketTreeBackColor.B
        ' All three channels must be at most 50 for the lightening branch, so a colour like
        ' (30,30,200) takes the darkening branch.
        If dR <= 50 And dG <= 50 And dB <= 50 Then
            Dim changeR As Integer
            Dim changeG As Integer
            Dim changeB As Integer
            Dim changeR2 As Integer
            Dim changeG2 As Integer
            Dim changeB2 As Integer
            If hilited = False Then
                changeR = dR + 20
                If changeR > 255 Then changeR = 255
                changeG = dG + 20
                If changeG > 255 Then changeG = 255
                changeB = dB + 20
                If changeB > 255 Then changeB = 255
                changeR2 = dR + 80
                If changeR2 > 255 Then changeR2 = 255
                changeG2 = dG + 80
                If changeG2 > 255 Then changeG2 = 255
                changeB2 = dB + 80
                If changeB2 > 255 Then changeB2 = 255
                Return New LinearGradientBrush(rect, Color.FromArgb(changeR, changeG, changeB), Color.FromArgb(changeR2, changeG2, changeB2), LinearGradientMode.Vertical)
            Else
                changeR = dR + 100
                If changeR > 255 Then changeR = 255
                changeG = dG + 100
                If changeG > 255 Then changeG = 255
                changeB = dB + 100
                If changeB > 255 Then changeB = 255
                changeR2 = dR + 160
                If changeR2 > 255 Then changeR2 = 255
                changeG2 = dG + 160
                If changeG2 > 255 Then changeG2 = 255
                changeB2 = dB + 160
                If changeB2 > 255 Then changeB2 = 255
                Return New LinearGradientBrush(rect, Color.FromArgb(changeR, changeG, changeB), Color.FromArgb(changeR2, changeG2, changeB2), LinearGradientMode.Vertical)
            End If
        Else
            Dim changeR As Integer
            Dim changeG As Integer
            Dim changeB As Integer
            Dim changeR2 As Integer
            Dim changeG2 As Integer
            Dim changeB2 As Integer
            If hilited = False Then
                ' Only one channel has to exceed 50 to land here, so the others can drop below
                ' zero and are clamped, e.g. (200,10,10) not highlighted runs from (180,0,0) to
                ' (120,0,0).
                changeR = dR - 20
                If changeR < 0 Then changeR = 0
                changeG = dG - 20
                If changeG < 0 Then changeG = 0
                changeB = dB - 20
                If changeB < 0 Then changeB = 0
                changeR2 = dR - 80
                If changeR2 < 0 Then changeR2 = 0
                changeG2 = dG - 80
                If changeG2 < 0 Then changeG2 = 0
                changeB2 = dB - 80
                If changeB2 < 0 Then changeB2 = 0
                Return New LinearGradientBrush(rect, Color.FromArgb(changeR, changeG, changeB), Color.FromArgb(changeR2, changeG2, changeB2), LinearGradientMode.Vertical)
            Else
                changeR = dR - 100
                If changeR < 0 Then changeR = 0
                changeG = dG - 100
                If changeG < 0 Then changeG = 0
                changeB = dB - 100
                If changeB < 0 Then changeB = 0
                changeR2 = dR - 160
                If changeR2 < 0 Then changeR2 = 0
                changeG2 = dG - 160
                If changeG2 < 0 Then changeG2 = 0
                changeB2 = dB - 160
                If changeB2 < 0 Then changeB2 = 0
                Return New LinearGradientBrush(rect, Color.FromArgb(changeR, changeG, changeB), Color.FromArgb(changeR2, changeG2, changeB2), LinearGradientMode.Vertical)
            End If
        End If
    End Function
    ''' <summary>
    ''' Paints one node. It records the node's bounds and compares the node's event id with the
    ''' current market node of the active tab (or of its selected layout page). It then draws a
    ''' shaded box, an optional time box, the in-play icon, the text and a loading spinner. Any
    ''' exception is logged and the node is left partly drawn.
    ''' </summary>
    Private Sub MyTreeView_DrawNode(ByVal sender As Object, ByVal e As System.Windows.Forms.DrawTreeNodeEventArgs)

        Try
            If Me.Enabled = False Then Exit Sub
            ' Tag must hold the eventTreeNode; nodes without one are not drawn at all.
            Dim node As eventTreeNode = e.Node.Tag
            If IsNothing(node) Then Exit Sub
            Dim nodeKey As String = node.path & "|" & node.Text
            If nodeKey = "" Then nodeKey = "Betfair"
            ' Hashtable.Add throws on an existing key, so the old entry is removed first to keep
            ' only the latest bounds.
            If nodeRects.ContainsKey(nodeKey) Then
                nodeRects.Remove(nodeKey)
            End If
            nodeRects.Add(nodeKey, e.Bounds)

            Dim txt As String = node.Text

            Dim brush As SolidBrush
            Dim nodeRect As Rectangle
            Dim highlightRect As Rectangle
            Dim searchFormat As New StringFormat
            Dim marketHilited As Boolean = False
            Dim currentTab As betfairTabPage = MainForm.TabControl1.SelectedTab
            ' A nonzero selectedLayoutRow points at an inner page one below it, so row 1 maps to
            ' TabControl2 page 0, and that page's current market drives the highlight.
            If currentTab.selectedLayoutRow <> 0 Then
                currentTab = currentTab.TabControl2.TabPages(currentTab.selectedLayoutRow - 1)
            End If
            If Not IsNothing(currentTab.currentMarketNode) Then
                ' Matching is by event id, so every node sharing the current market's event id is
                ' highlighted.
                marketHilited = (node.bfEvent.eventId = currentTab.currentMarketNode.bfEvent.eventId)
            End If

            searchFormat.LineAlignment = StringAlignment.Center
            searchFormat.Trimming = StringTrimming.EllipsisCharacter
            If node.foundBySearch Then
                brush = New SolidBrush(Color.Green)
            Else
                brush = New SolidBrush(Me.ForeColor)
            End If
            ' The box stretches to 30 px short of the control's right edge, and losing 2 px of
            ' height leaves a gap between stacked node boxes.
            nodeRect = New Rectangle(e.Bounds.X, e.Bounds.Y, Me.Right - e.Bounds.Left - 30, e.Bounds.Height)
            nodeRect.Height = nodeRect.Height - 2

            If node.bfEvent.inPlay And My.Settings.ShadedMarketTree Then
                nodeRect.X = nodeRect.X + 15
            End If
            ' Widens the box to the text width plus 10 px when the control is too narrow, so the
            ' text is never cut below that width.
            If nodeRect.Width < e.Graphics.MeasureString(txt, Me.Font).Width + 10 Then nodeRect.Width = e.Graphics.MeasureString(txt, Me.Font).Width + 10
            If My.Settings.ShadedMarketTree Then
                ' The highlight flag only changes which offsets getGradientBrush applies; the
                ' Using block disposes each brush after the fill.
                If marketHilited = False Then
                    Using gradBrush As LinearGradientBrush = getGradientBrush(nodeRect, marketHilited)
                        e.Graphics.FillRectangle(gradBrush, nodeRect)
                    End Using
                Else
                    Using gradBrush As LinearGradientBrush = getGradientBrush(nodeRect, marketHilited)
                        e.Graphics.FillRectangle(gradBrush, nodeRect)
                    End Using
                End If
                ' A ':' as the third character marks a leading "hh:mm" time, e.g. "14:30 Ascot";
                ' the first five characters get a light blue box.
                If Mid(txt, 3, 1) = ":" Then
                    highlightRect = New Rectangle(nodeRect.X, nodeRect.Y, e.Graphics.MeasureString(Mid(txt, 1, 5), Me.Font).Width, nodeRect.Height)
                    e.Graphics.FillRectangle(Brushes.LightBlue, highlightRect)
                    e.Graphics.DrawRectangle(Pens.DarkGray, highlightRect)
                End If
                e.Graphics.DrawRectangle(Pens.DarkGray, nodeRect)
                If node.bfEvent.inPlay Then
                    ' The icon sits in the 15 px margin made above, 5 px below the box's top.
                    e.Graphics.DrawImage(inPlayIcon, New Point(nodeRect.X - 15, nodeRect.Y + 5))
                End If
            Else
                ' Without shading, only the highlighted node gets a fill and the rest keep the
                ' control's background.
                If marketHilited Then
                    e.Graphics.FillRectangle(Brushes.DarkGray, nodeRect)
                End If
            End If
            ' Text and spinner are drawn only for visible nodes, while the bounds were recorded
            ' before this check.
            If e.Node.IsVisible Then
                e.Graphics.DrawString(txt, Me.Font, brush, nodeRect, searchFormat)
                If node.loading Then
                    ' Picks frame gifFrameIndex along the first frame dimension and draws it as a
                    ' square of the node's height at the right edge of the client area, e.g.
                    ' height 18 in a 300 px client gives a square at x 282.
                    Dim frameDimension As FrameDimension = New FrameDimension(loadingGif.FrameDimensionsList(0))
                    loadingGif.SelectActiveFrame(frameDimension, gifFrameIndex)
                    nodeRect = Me.ClientRectangle
                    nodeRect = New Rectangle(nodeRect.Right - e.Bounds.Height, e.Bounds.Top, e.Bounds.Height, e.Bounds.Height)
                    e.Graphics.DrawImage(loadingGif, nodeRect)
                End If
            End If
            brush.Dispose()
            searchFormat.Dispose()

        Catch ex As Exception
            logDiagnostic(Nothing, ex.ToString, Nothing)
        End Try

    End Sub
#End Region
#Region "context menu"
    ''' <summary>
    ''' Builds the tree's right-click menu: a market opens in a new tab or joins the selected
    ''' tab's coupon; an event with place markets adds its win or its place markets to the coupon.
    ''' contextMenu_popUp shows the items that fit the node and adds the custom coupons.
    ''' </summary>
    Public Sub New()
        ' Items are wired to their handlers here, before the menu is created, so the popup handler
        ' can toggle their Visible flags.
        MyBase.New()
        customMenuItems = New ArrayList
        newTabMenuItem = New MenuItem("Open in new tab", AddressOf newTabMenuItem_Click)
        addWinMarketsMenuItem = New MenuItem("Add win markets to coupon", AddressOf addEventMarketsMenuItem_Click)
        addPlaceMarketsMenuItem = New MenuItem("Add place markets to coupon", AddressOf addEventMarketsMenuItem_Click)
        ' Fixed order: new tab, add to coupon, win markets, place markets; custom coupon items are
        ' appended after these on each popup.
        ContextMenu = New ContextMenu({newTabMenuItem, New MenuItem("Add to coupon", AddressOf AddMarketMenuItem_Click), addWinMarketsMenuItem, addPlaceMarketsMenuItem})
        AddHandler ContextMenu.Popup, Sub() contextMenu_popUp()
    End Sub
    ''' <summary>
    ''' Serves both the win and place items and tells them apart by sender. A child market counts as
    ''' place when its upper-cased name contains "PLACE", so "To Be Placed" goes to the place list
    ''' and every other child to the win list. The result loads into the selected tab, and nothing
    ''' happens when the list is empty.
    ''' </summary>
    Private Sub addEventMarketsMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim place As Boolean = sender Is addPlaceMarketsMenuItem
        Dim markets As New List(Of eventTreeNode)
        For Each nde As eventTreeNode In MainForm.newTabNode.Nodes
            If (InStr(nde.bfEvent.eventName.ToUpper, "PLACE") <> 0) = place Then markets.Add(nde)
        Next
        If markets.Count > 0 Then loadCoupon(MainForm.TabControl1.SelectedTab, markets.ToArray)
    End Sub
    Private Sub AddMarketMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        MainForm.addCouponMarket(MainForm.newTabNode, Nothing)
    End Sub
    Public WithEvents newTabMenuItem As MenuItem
    ''' <summary>
    ''' Creates and adds the tab, switches its interface when the default setting is 1, loads
    ''' newTabNode into it, selects it, recolours the betting options, and then runs the quick-pick
    ''' auto load if enabled.
    ''' </summary>
    Private Sub newTabMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim newTab As betfairTabPage = New betfairTabPage(False, Nothing, 0, 0)
        MainForm.TabControl1.TabPages.Add(newTab)
        If My.Settings.defaultInterface = 1 Then
            newTab.switchInterfaceClicked(False)
        End If
        newTab.goMarket(MainForm.newTabNode, True, False, False, Nothing)
        MainForm.TabControl1.setSelectedTab(newTab)
        MainForm.setBettingOptionsBackColor()
        If My.Settings.autoLoadQuickPickOnNewTab Then
            newTab.autoLoadMarkets(False, My.Settings.autoLoadMarketsList, "", False)
        End If
    End Sub
    Public WithEvents addWinMarketsMenuItem As MenuItem
    Public WithEvents addPlaceMarketsMenuItem As MenuItem
    ''' <summary>
    ''' A node with children hides "Open in new tab" and shows the win and place items only when
    ''' some child is a place market; a leaf node shows only "Open in new tab". "Add to coupon" is
    ''' never toggled. With no newTabNode it returns early, leaving the last popup's items in place.
    ''' </summary>
    Private Sub contextMenu_popUp()

        Try
            If IsNothing(MainForm.newTabNode) Then Exit Sub
            If MainForm.newTabNode.Nodes.Count <> 0 Then
                newTabMenuItem.Visible = False
                If arePlaceMarkets(MainForm.newTabNode) Then
                    addWinMarketsMenuItem.Visible = True
                    addPlaceMarketsMenuItem.Visible = True

                Else
                    addWinMarketsMenuItem.Visible = False
                    addPlaceMarketsMenuItem.Visible = False
                End If
            Else
                newTabMenuItem.Visible = True
                addWinMarketsMenuItem.Visible = False
                addPlaceMarketsMenuItem.Visible = False
            End If
            addCustomCouponMenuItems()

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Returns True at the first child whose name contains "PLACE" in any case; it returns False
    ''' for no children, no such child, or an error.
    ''' </summary>
    Private Function arePlaceMarkets(ByVal nde As eventTreeNode) As Boolean
        Try
            For Each chld As eventTreeNode In nde.Nodes
                If InStr(chld.bfEvent.eventName.ToUpper, "PLACE") <> 0 Then Return True
            Next
        Catch ex As Exception

        End Try
        Return False
    End Function
    ''' <summary>
    ''' Removes the items added by the previous popup, then, for a node with children, adds one
    ''' submenu per saved coupon for the node's tab plus an "Add custom coupon" item. The tab is the
    ''' second backslash-separated segment of the node's path.
    ''' </summary>
    Private Sub addCustomCouponMenuItems()

        Try
            Dim couponTab As String
            Dim couponName As String
            Dim couponEvents As String
            ' Each '#'-separated entry reads "tab|name|events", the events being joined by '~',
            ' e.g. "*soccer|My Games|Arsenal v Chelsea~Leeds v Hull"; a leading '*' on the tab is
            ' ignored when matching.
            Dim tmpCustomTreeCoupons As String() = Split(My.Settings.customTreeCoupons, "#")
            For Each mnu As MenuItem In customMenuItems
                ContextMenu.MenuItems.Remove(mnu)
            Next
            customMenuItems.Clear()
            If MainForm.newTabNode.Nodes.Count <> 0 Then
                Dim tabNme As String = Split(MainForm.newTabNode.path, "\")(1)
                ' Maps this tab name to "soccer" so coupons saved under "soccer" appear for
                ' fixture nodes.
                If tabNme.ToUpper = "SOCCER - FIXTURES" Then
                    tabNme = "soccer"
                End If
                If My.Settings.customTreeCoupons <> "" Then
                    For Each menuItemText In tmpCustomTreeCoupons
                        If menuItemText <> "" Then
                            Dim couponMenuItem As String() = Split(menuItemText, "|")
                            couponTab = couponMenuItem(0)
                            If Mid(couponTab, 1, 1) = "*" Then
                                couponTab = Mid(couponTab, 2)
                            End If
                            ' Doubling '&' makes the menu show a literal ampersand instead of a
                            ' mnemonic underline; deleteCouponMenuItem undoes it when matching.
                            couponName = Replace(couponMenuItem(1), "&", "&&")
                            couponEvents = couponMenuItem(2)
                            If tabNme.ToUpper = couponTab.ToUpper Then
                                Dim newMenuItem As MenuItem = New MenuItem(couponName)
                                newMenuItem.MenuItems.Add("Open", New EventHandler(AddressOf customMenuItems_Click))
                                newMenuItem.MenuItems.Add("Open in new tab", New EventHandler(AddressOf customMenuItems_Click))
                                newMenuItem.MenuItems.Add("Edit", New EventHandler(AddressOf customMenuItems_Click))
                                newMenuItem.MenuItems.Add("Delete", New EventHandler(AddressOf customMenuItems_Click))
                                ' The tag keeps the tab without '*' plus the events string, while
                                ' the coupon name stays in the item text; open, edit and delete
                                ' read both.
                                newMenuItem.Tag = couponTab & "|" & couponEvents
                                ContextMenu.MenuItems.Add(newMenuItem)
                                customMenuItems.Add(newMenuItem)
                            End If
                        End If
                    Next

                End If
                ' Its tag holds only the tab name, with no '|', so editCouponMenuItem treats it as
                ' a new coupon with empty name and events.
                Dim addMenuItem As MenuItem = New MenuItem("Add custom coupon", New EventHandler(AddressOf customMenuItems_Click))
                addMenuItem.Tag = tabNme
                ContextMenu.MenuItems.Add(addMenuItem)
                customMenuItems.Add(addMenuItem)
            End If
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Dispatches on the clicked item's text. The four sub-items act on their parent, which holds
    ''' the tag and the coupon name, while "Add custom coupon" passes itself.
    ''' </summary>
    Private Sub customMenuItems_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        Try
            Dim mi As MenuItem = CType(sender, MenuItem)
            Select Case mi.Text
                Case "Open"
                    openCoupon(mi.Parent)
                Case "Open in new tab"
                    openCouponInNewTab(mi.Parent)
                Case "Edit"
                    editCouponMenuItem(mi.Parent)
                Case "Delete"
                    deleteCouponMenuItem(mi.Parent)
                Case "Add custom coupon"
                    editCouponMenuItem(mi)
            End Select

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' A tag containing '|' means an existing coupon, so its name and events prefill the editor;
    ''' otherwise the editor opens empty for the tag's tab. The form is shown before editMenuItems
    ''' fills it.
    ''' </summary>
    Private Sub editCouponMenuItem(ByVal menuItm As MenuItem)

        Try
            Dim editForm As EditCustomCouponMenu = New EditCustomCouponMenu
            Dim couponTab As String
            Dim couponParent As String
            Dim couponEvents As String
            Dim tmp As String() = Split(menuItm.Tag, "|")
            couponTab = tmp(0)
            If tmp.Length > 1 Then
                couponParent = menuItm.Text
                couponEvents = tmp(1)
            Else
                couponParent = ""
                couponEvents = ""
            End If
            editForm.Show()
            editForm.editMenuItems(couponTab, couponParent, couponEvents)


        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' After a Yes answer, rebuilds the setting from the entries that do not match, joined by '#'.
    ''' An entry without a '|' makes the index 1 lookup throw; the catch swallows it and the setting
    ''' stays unchanged.
    ''' </summary>
    Private Sub deleteCouponMenuItem(ByVal menuItm As MenuItem)

        Try
            Dim tmpCustomTreeCoupons As String() = Split(My.Settings.customTreeCoupons, "#")
            Dim updatedCustomTreeCoupons As String = ""
            Dim couponTab As String = Split(menuItm.Tag, "|")(0)
            Dim parentNode As String = menuItm.Text

            If MsgBox("Are you sure you want to delete " & parentNode, MsgBoxStyle.YesNo + MsgBoxStyle.SystemModal, "Delete menu item") = MsgBoxResult.Yes Then
                For j As Integer = 0 To tmpCustomTreeCoupons.Length - 1
                    Dim tmpCustomTreeCoupon As String() = Split(tmpCustomTreeCoupons(j), "|")
                    Dim couponMatch As Boolean
                    ' Matching ignores case on both the tab and the name, and a leading "*" on the
                    ' stored tab. Every matching entry is dropped, and all others are kept in their
                    ' order.
                    If If(Mid(tmpCustomTreeCoupon(0), 1, 1) = "*", Mid(tmpCustomTreeCoupon(0), 2), tmpCustomTreeCoupon(0)).ToUpper = couponTab.ToUpper And tmpCustomTreeCoupon(1).ToUpper = Replace(parentNode.ToUpper, "&&", "&") Then
                        couponMatch = True
                    Else
                        couponMatch = False
                    End If
                    If couponMatch = False Then
                        updatedCustomTreeCoupons = updatedCustomTreeCoupons & tmpCustomTreeCoupons(j) & "#"
                    End If
                Next
                ' Drops the trailing '#', e.g. "a|X|e1#" becomes "a|X|e1"; when every entry
                ' matched, the setting becomes empty.
                If updatedCustomTreeCoupons <> "" Then
                    updatedCustomTreeCoupons = Mid(updatedCustomTreeCoupons, 1, Len(updatedCustomTreeCoupons) - 1)
                End If
                My.Settings.customTreeCoupons = updatedCustomTreeCoupons
            End If


        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Each saved event name is compared, ignoring case, with the text of newTabNode's children
    ''' after removeTime strips the time. The first match per name is taken and names without a
    ''' match are skipped. The markets load into the selected tab in saved order, and nothing loads
    ''' when none match.
    ''' </summary>
    Private Sub openCoupon(ByVal menuItm As MenuItem)

        Try
            Dim tb As betfairTabPage = MainForm.TabControl1.SelectedTab
            Dim eventNodes As ArrayList = New ArrayList
            Dim tmp As String() = Split(menuItm.Tag, "|")
            Dim events As String() = Split(tmp(1), "~")
            For Each ev As String In events
                For Each nde As eventTreeNode In MainForm.newTabNode.Nodes
                    If removeTime(nde.Text.ToUpper) = ev.ToUpper Then
                        eventNodes.Add(nde)
                        Exit For
                    End If
                Next
            Next
            If eventNodes.Count > 0 Then
                Dim markets1(eventNodes.Count - 1) As eventTreeNode
                eventNodes.CopyTo(markets1)
                loadCoupon(tb, markets1)
            End If
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Same matching as openCoupon but into a fresh tab, which is created, selected and auto-loaded
    ''' before matching, so it stays open even when no event matches.
    ''' </summary>
    Private Sub openCouponInNewTab(ByVal menuItm As MenuItem)

        Try
            Dim newTab As betfairTabPage = New betfairTabPage(False, Nothing, 0, 0)
            MainForm.TabControl1.TabPages.Add(newTab)
            MainForm.TabControl1.setSelectedTab(newTab)
            If My.Settings.defaultInterface = 1 Then
                newTab.switchInterfaceClicked(False)
            End If
            MainForm.setBettingOptionsBackColor()
            If My.Settings.autoLoadQuickPickOnNewTab Then
                newTab.autoLoadMarkets(False, My.Settings.autoLoadMarketsList, "", False)
            End If
            Dim eventNodes As ArrayList = New ArrayList
            Dim tmp As String() = Split(menuItm.Tag, "|")
            Dim events As String() = Split(tmp(1), "~")
            For Each ev As String In events
                For Each nde As eventTreeNode In MainForm.newTabNode.Nodes
                    If removeTime(nde.Text.ToUpper) = ev.ToUpper Then
                        eventNodes.Add(nde)
                        Exit For
                    End If
                Next
            Next
            If eventNodes.Count > 0 Then
                Dim markets1(eventNodes.Count - 1) As eventTreeNode
                eventNodes.CopyTo(markets1)
                loadCoupon(newTab, markets1)
            End If
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Strips a leading "hh:mm " time: "14:30 ASCOT" has ':' third, so Mid from position 7 gives
    ''' "ASCOT". Any other string is returned unchanged.
    ''' </summary>
    Private Function removeTime(ByVal s As String) As String

        If Mid(s, 3, 1) = ":" Then
            Return Trim(Mid(s, 7))
        Else
            Return s
        End If
    End Function

#End Region
#Region "load coupon"
    Private Sub loadCoupon(ByVal tb As betfairTabPage, ByVal marketIds As eventTreeNode())
        Dim cnt As Integer
        ' couponIsLoading blocks a second load on the same tab while one runs; the catch here and
        ' CouponLoader's failure path clear it again.
        If tb.couponIsLoading Then Exit Sub
        tb.couponIsLoading = True

        Try
            'prepare form
            tb.loadCouponProgFrm = New Progress
            tb.loadCouponProgFrm.Text = "Opening Coupon ..."
            tb.loadCouponProgFrm.ProgressBar1.Minimum = 0
            tb.loadCouponProgFrm.Owner = MainForm
            tb.loadCouponProgFrm.Show()
            cnt = -1
            MainForm.Refresh()

            If Not IsNothing(marketIds) Then
                cnt = marketIds.Length - 1
                If cnt <> -1 Then
                    tb.loadCouponProgFrm.ProgressBar1.Value = 0
                    ' Maximum is the last index, so 4 markets give a range of 0..3 and the final
                    ' market's index fills the bar.
                    tb.loadCouponProgFrm.ProgressBar1.Maximum = cnt
                    tb.loadCouponProgFrm.Text = "Opening Coupon ..."
                    'set correct interface
                    If tb.betfairInterfaceType = 1 Then
                        tb.switchInterfaceClicked(False)
                    End If
                    Dim l As CouponLoader = New CouponLoader
                    l.myTabPage = tb
                    ' The worker thread keeps the UI responsive between the paced adds, and
                    ' IsBackground stops it from keeping the process alive at exit.
                    Dim th As Thread = New Thread(AddressOf l.loadMarkets)
                    th.IsBackground = True
                    th.Start(marketIds)
                End If
            Else
                tb.loadCouponProgFrm.Close()
                MsgBox("No markets found.", MsgBoxStyle.SystemModal)
            End If
        Catch ex As Exception
            tb.couponIsLoading = False
            tb.loadCouponProgFrm.Close()
            MsgBox("Error loading custom coupon, please try again.", MsgBoxStyle.SystemModal)
            logDiagnostic(tb, "Error loading custom coupon:" & ex.ToString(), Nothing)
        End Try
    End Sub
#End Region
#Region "custom coupon"
    Private Class CouponLoader
        Public myTabPage As betfairTabPage
        ''' <summary>
        ''' Runs on the worker thread. Each market is added on the UI thread through Invoke, which
        ''' waits for completion, so cont is read before its increment; a 250 ms pause follows each
        ''' add. The first failure logs, closes the progress form, clears couponIsLoading and skips
        ''' the remaining markets.
        ''' </summary>
        Public Sub loadMarkets(ByVal arry As Object)
            Dim cont As Integer = 0
            Dim markets As eventTreeNode() = CType(arry, eventTreeNode())
            For Each mktNde In markets

                Try
                    myTabPage.Invoke(New MethodInvoker(Sub()
                                                           myTabPage.loadCouponProgFrm.ProgressBar1.Value = cont
                                                           addCouponMarket(myTabPage, mktNde, Nothing)
                                                       End Sub))
                Catch ex As Exception
                    logDiagnostic(myTabPage, "Error loading coupon market:" & ex.ToString, Nothing)
                    ' This inner Invoke can itself fail, e.g. if the tab is gone, and that failure
                    ' is ignored.
                    Try
                        myTabPage.Invoke(New MethodInvoker(Sub()
                                                               myTabPage.loadCouponProgFrm.Close()
                                                               myTabPage.couponIsLoading = False
                                                           End Sub))
                    Catch
                    End Try
                    Exit For
                End Try
                cont = cont + 1
                Thread.Sleep(250)
            Next
        End Sub


    End Class
    ''' <summary>
    ''' Returns "name|id" for each child of mainNode in tree order, e.g. a child named Tennis with
    ''' id 2 gives "Tennis|2". It returns Nothing when there are no children or on an error.
    ''' </summary>
    Public Function getSports() As String()
        Dim sports As String() = Nothing

        Try
            If mainNode.Nodes.Count > 0 Then
                ReDim sports(mainNode.Nodes.Count - 1)
                Dim cnt As Integer = -1
                For Each nde As eventTreeNode In mainNode.Nodes
                    cnt = cnt + 1
                    sports(cnt) = nde.bfEvent.eventName & "|" & nde.bfEvent.eventId
                Next
            End If
        Catch ex As Exception

        End Try
        Return sports
    End Function
#End Region


End Class
