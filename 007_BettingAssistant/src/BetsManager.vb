''' <summary>
''' The bets manager panel of a betfairTabPage, where new bets are entered before they are
''' placed.
''' </summary>
Public Class BetsManager
    Inherits Panel
End Class
