''' <summary>
''' A node of the market tree. It carries the exchange event it stands for, its path in the tree,
''' the events linked to it and the state of a market load started from it.
''' </summary>
Public Class eventTreeNode
    Inherits TreeNode

    Public bfEvent As BetfairEvent
    ''' <summary>
    ''' Backslash-separated path of the node in the tree.
    ''' </summary>
    Public path As String
    ''' <summary>
    ''' Other nodes of the same fixture (filled by MyTreeView.addRelatedEvents).
    ''' </summary>
    Public relatedEvents As New ArrayList
    Public foundBySearch As Boolean
    ''' <summary>
    ''' Settled results of a historic market, keyed by selectionId &amp; "_" &amp; subMarket.
    ''' </summary>
    Public historicSettledSelecs As Hashtable
    Public marketResp As GetMarketResp
    Public loading As Boolean
    Public cancelLoad As Boolean
    Public loadingProgressTimer As Threading.Timer
    ''' <summary>
    ''' The kind of node the tree's click reads: "Standard Poker" or "Turbo Poker" for a poker
    ''' node, "" for an exchange event or market. The TreeNode's own Tag holds the node itself,
    ''' which the tree's click and drawing read.
    ''' </summary>
    Public Shadows Property Tag As String = ""

    Public Sub New(bfEvent_ As BetfairEvent, path_ As String)
        bfEvent = bfEvent_
        path = path_
        MyBase.Tag = Me
    End Sub
End Class
