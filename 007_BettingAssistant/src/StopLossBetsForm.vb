''' <summary>
''' Window of the stop loss bets of one tab page.
''' </summary>
Public Class StopLossBetsForm
    Inherits Form

    Private tb As betfairTabPage
    ''' <summary>
    ''' One entry per selection row: whether its stop loss is active.
    ''' </summary>
    Public stopLossActive() As Boolean

    Public Sub New(ByVal tb_ As betfairTabPage)
        tb = tb_
    End Sub
End Class
