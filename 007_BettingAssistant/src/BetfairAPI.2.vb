Partial Public Class BetfairAPI

    ''' <summary>
    ''' Raised after every updateBets call that got results back, with the whole result set
    ''' (failed entries included), whichever instance made the call.
    ''' </summary>
    Public Shared Event betsUpdated(ByVal betResults() As UpdateBetsResult)

    Private Sub raiseBetsUpdatedEvent(ByVal betResults() As UpdateBetsResult)
        RaiseEvent betsUpdated(betResults)
    End Sub

End Class
