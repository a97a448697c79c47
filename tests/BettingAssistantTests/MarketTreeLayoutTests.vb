Imports System.Windows.Forms
Imports Betting_Assistant
Imports Xunit

''' <summary>
''' Where the market tree window stands: over the place that the selected tab keeps for it in
''' its left panel, clear of the tab's options and of its quick pick list.
''' </summary>
<Collection("Main window")>
Public Class MarketTreeLayoutTests

    Private ReadOnly main As Main

    Public Sub New(ByVal fixture As MainWindowFixture)
        main = fixture.main
    End Sub

    Private Shared Function onScreen(ByVal c As Control) As Rectangle
        Return c.RectangleToScreen(c.ClientRectangle)
    End Function

    ' With two tabs, the second selected, and the window made larger, the tree follows the
    ' second tab's place and lies over none of its option pages nor its quick pick list.
    <Fact>
    Public Sub market_tree_stands_in_the_selected_tabs_place_clear_of_its_controls()
        main.selectMarketTreeFrm = New SelectMarketTreeForm With {.Owner = main}
        main.selectMarketTreeFrm.Show()
        Dim tabs() As betfairTabPage = {New betfairTabPage(False, Nothing, 0, 0), New betfairTabPage(False, Nothing, 0, 0)}
        Try
            main.TabControl1.TabPages.AddRange(tabs)
            main.TabControl1.SelectedTab = tabs(1)
            main.Size = New Size(main.Width + 200, main.Height + 200)
            Application.DoEvents()

            Dim tree As Rectangle = main.selectMarketTreeFrm.Bounds
            Assert.Equal(onScreen(tabs(1).selectMarketBottomPanel1), tree)
            Assert.False(tree.IntersectsWith(onScreen(tabs(1).mainTopPanel)), "the tree lies over the options")
            Assert.False(tree.IntersectsWith(onScreen(tabs(1).quickPickList)), "the tree lies over the quick pick list")
        Finally
            For Each tb As betfairTabPage In tabs
                main.TabControl1.TabPages.Remove(tb)
                tb.Dispose()
            Next
            main.selectMarketTreeFrm.Dispose()
            main.selectMarketTreeFrm = Nothing
        End Try
    End Sub

End Class
