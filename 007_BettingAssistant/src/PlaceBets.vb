''' <summary>
''' Places, updates and cancels the bets that a tab, the ladder, Excel or a remote client asks
''' for.
''' </summary>
Public Class PlaceBets

    ''' <summary>
    ''' Called once a multiple-bet request has its results.
    ''' </summary>
    Public Delegate Sub multiBetCallBackDeleg(results As MultiBetResults)

End Class
