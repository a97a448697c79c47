''' <summary>
''' Price refresher of a betfairTabPage (the tab's refreshOCPricesObj).
''' </summary>
Public Class RefreshOCPrices
End Class
