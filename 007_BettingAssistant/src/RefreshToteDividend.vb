''' <summary>
''' Refreshes the tote dividends of one betfairTabPage's market (the tab's toteDividends). The tab
''' disposes it when it closes.
''' </summary>
Public Class RefreshToteDividend
    Inherits System.ComponentModel.Component
End Class
