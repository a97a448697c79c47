''' <summary>
''' Keeps the bets of one betfairTabPage's market up to date (the tab's refreshBetsObj).
''' </summary>
Public Class RefreshBets

    ''' <summary>
    ''' A profit and loss entry of the market; betfairTabPage.marketProfitAndLoss holds an array of
    ''' them.
    ''' </summary>
    Public Class ProfitAndLoss
    End Class

End Class
