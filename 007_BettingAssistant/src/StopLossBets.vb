''' <summary>
''' The stop-loss bets of one betfairTabPage (the tab's stopLBets).
''' </summary>
Public Class StopLossBets
End Class
