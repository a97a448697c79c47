''' <summary>
''' Quick pick list of the tab page. Its items are the eventTreeNode markets to step through;
''' itemsList holds one AutoSelectMarketDetails per item, in the same order, with the market reply
''' kept for it (Nothing makes the tab fetch the market again). selecIndex is the item of the
''' market the tab shows, -1 for none, and is drawn highlighted.
''' </summary>
Public Class MyListBox
    Inherits ListBox

    Public tb As betfairTabPage
    Public itemsList As New List(Of AutoSelectMarketDetails)
    ''' <summary>
    ''' Every market picked since the list was last cleared; loadList shows them again.
    ''' </summary>
    Private storedList As New List(Of AutoSelectMarketDetails)
    Private selecIndex_ As Integer = -1

    Public Event contentChanged()
    Public Event itemsDeleted()

    Public Sub New(Optional ByVal tb_ As betfairTabPage = Nothing)
        MyBase.New()
        tb = tb_
        DrawMode = DrawMode.OwnerDrawFixed
        BackColor = My.Settings.quickPickBackColor
        ForeColor = My.Settings.quickPickForeColor
    End Sub

    ''' <summary>
    ''' Setting an item opens its market in the tab, unless the tab shows it already (as when
    ''' checkQuickPickList marks the market just opened). It also sets the tab's first and last
    ''' quick pick flags.
    ''' </summary>
    Public Property selecIndex As Integer
        Get
            Return selecIndex_
        End Get
        Set(value As Integer)
            selecIndex_ = value
            tb.firstQuickPickMarket = value = 0
            tb.lastQuickPickMarket = value <> -1 And value = Items.Count - 1
            Invalidate()
            If value <> -1 Then
                Dim nde As eventTreeNode = CType(Items(value), eventTreeNode)
                If nde.bfEvent.eventId.ToString <> tb.currentMarketId Then
                    tb.goMarket(nde, True, True, False, itemsList(value).marketResp)
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Markets after the one shown; all of them while none is shown.
    ''' </summary>
    Public ReadOnly Property remainingCount As Integer
        Get
            Return Items.Count - 1 - selecIndex_
        End Get
    End Property

    Public Sub addMarket(ByVal nde As eventTreeNode)
        Dim details As New AutoSelectMarketDetails
        details.eventNode = nde
        details.bfEvent = nde.bfEvent
        details.marketId = nde.bfEvent.eventId
        details.quickPickIndex = Items.Count
        storedList.Add(details)
        itemsList.Add(details)
        Items.Add(nde)
        RaiseEvent contentChanged()
    End Sub

    Public Sub clearList()
        Dim hadItems As Boolean = Items.Count > 0
        storedList.Clear()
        itemsList.Clear()
        Items.Clear()
        selecIndex_ = -1
        If hadItems Then RaiseEvent itemsDeleted()
        RaiseEvent contentChanged()
    End Sub

    ''' <summary>
    ''' Shows again, for tab tb_, the markets picked since the list was last cleared whose name
    ''' contains filter ("" shows them all). No market is marked shown until the tab's
    ''' checkQuickPickList finds it.
    ''' </summary>
    Public Sub loadList(ByVal tb_ As betfairTabPage, ByVal filter As String)
        tb = tb_
        itemsList.Clear()
        Items.Clear()
        selecIndex_ = -1
        For Each details As AutoSelectMarketDetails In storedList
            If filter = "" OrElse InStr(details.eventNode.Text, filter, CompareMethod.Text) > 0 Then
                details.quickPickIndex = Items.Count
                itemsList.Add(details)
                Items.Add(details.eventNode)
            End If
        Next
        RaiseEvent contentChanged()
    End Sub

    ''' <summary>
    ''' Opens every listed market in the tab, the first one clearing the coupon when clearCoupon
    ''' is set and the others joining it.
    ''' </summary>
    Public Sub openAllQuickPickMarkets(ByVal clearCoupon As Boolean)
        For i As Integer = 0 To Items.Count - 1
            tb.goMarket(CType(Items(i), eventTreeNode), clearCoupon And i = 0, True, False, itemsList(i).marketResp)
        Next
    End Sub

    Protected Overrides Sub OnMouseClick(e As MouseEventArgs)
        MyBase.OnMouseClick(e)
        Dim i As Integer = IndexFromPoint(e.Location)
        If i <> ListBox.NoMatches Then selecIndex = i
    End Sub

    Protected Overrides Sub OnDrawItem(e As DrawItemEventArgs)
        If e.Index < 0 Then Return
        Dim shown As Boolean = e.Index = selecIndex_
        Using back As New SolidBrush(If(shown, SystemColors.Highlight, My.Settings.quickPickBackColor)),
              fore As New SolidBrush(If(shown, SystemColors.HighlightText, My.Settings.quickPickForeColor))
            e.Graphics.FillRectangle(back, e.Bounds)
            e.Graphics.DrawString(CType(Items(e.Index), eventTreeNode).Text, e.Font, fore, e.Bounds.X + 2, e.Bounds.Y)
        End Using
    End Sub
End Class
