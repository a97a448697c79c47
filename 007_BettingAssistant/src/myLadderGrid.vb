''' <summary>
''' Price ladder of one runner. Its cells (CellClasses.vb, myLadderColumns.vb) read the ladder rows
''' from ladderData and the tab page from tb. parentPanel is the LadderPanel that shows it.
''' </summary>
Public Class myLadderGrid
    Inherits DataGridView

    Public tb As betfairTabPage
    Public ladderData As DataTable
    Public parentPanel As LadderPanel
    Public binaryMarket As Boolean

    ''' <summary>
    ''' Raised by any ladder when a tick offset price is moved.
    ''' </summary>
    Public Shared Event tickOffsetChanged(ByVal offsetBetType As String, ByVal oldPrice As Decimal, ByVal newPrice As Decimal, ByVal marketId As Integer, ByVal selecId_ As Long)
    ''' <summary>
    ''' Raised by any ladder when a stop loss price is moved.
    ''' </summary>
    Public Shared Event stopLossChanged(ByVal offsetBetType As String, ByVal oldPrice As Decimal, ByVal newPrice As Decimal, ByVal marketId As Integer, ByVal selecId_ As Long)
End Class
