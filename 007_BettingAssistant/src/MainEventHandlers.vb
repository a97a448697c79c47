Partial Public Class Main

    ''' <summary>
    ''' Type of the preferencesChanged event.
    ''' </summary>
    Public Delegate Sub preferencesChangedEventHandler()
    ''' <summary>
    ''' Type of the transCountUpdated event; count is the new transaction count.
    ''' </summary>
    Public Delegate Sub transCountUpdatedEventHandler(count As Integer)
    ''' <summary>
    ''' Type of the historicTimeLineStopped event.
    ''' </summary>
    Public Delegate Sub historicTimeLineStoppedEventHandler()
    ''' <summary>
    ''' Type of the historicUnmatchedBetsProcessed event.
    ''' </summary>
    Public Delegate Sub historicUnmatchedBetsProcessedEventHandler()

End Class
