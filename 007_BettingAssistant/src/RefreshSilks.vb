''' <summary>
''' Loads the silks of the runners of one betfairTabPage's market (the tab's refreshSilksObj).
''' </summary>
Public Class RefreshSilks
End Class
