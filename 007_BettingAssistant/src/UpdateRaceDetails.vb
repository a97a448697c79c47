''' <summary>
''' Refreshes the race details (status, going) of one betfairTabPage's market (the tab's
''' refreshRaceDetailsObj).
''' </summary>
Public Class UpdateRaceDetails
End Class
