''' <summary>
''' Refreshes the race details (status, going) of one betfairTabPage's market (the tab's
''' refreshRaceDetailsObj). The tab and its ladder popups listen to raceDetailsUpdated.
''' </summary>
Public Class UpdateRaceDetails

    ''' <summary>
    ''' The race of marketId has a new status; going is "" when not known.
    ''' </summary>
    Public Event raceDetailsUpdated(ByVal marketId As String, ByVal status As String, ByVal going As String)

    ''' <summary>
    ''' Hands the latest race details of a market to the listeners.
    ''' </summary>
    Public Sub detailsReceived(ByVal marketId As String, ByVal status As String, ByVal going As String)
        RaiseEvent raceDetailsUpdated(marketId, status, going)
    End Sub

End Class
