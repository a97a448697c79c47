''' <summary>
''' An event or market of the market tree, as an eventTreeNode holds it. A node without a start
''' time is an event parent; a node with one is a market.
''' </summary>
Public Class BetfairEvent
    Public eventId As Integer
    Public exchangeId As Integer
    Public eventName As String
    Public parentId As Integer
    Public startTime As Date?
    Public inPlay As Boolean
    Public isWinMarket As Boolean
    Public going As String
End Class
