''' <summary>
''' Refreshes the tote dividends of one betfairTabPage's market (the tab's toteDividends).
''' </summary>
Public Class RefreshToteDividend
End Class
