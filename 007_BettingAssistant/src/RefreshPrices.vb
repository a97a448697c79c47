''' <summary>
''' Refreshes the prices of one betfairTabPage's market (the tab's refreshPricesObj).
''' </summary>
Public Class RefreshPrices
End Class
