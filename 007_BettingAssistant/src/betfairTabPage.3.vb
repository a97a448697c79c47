Partial Public Class betfairTabPage
    Inherits TabPage

End Class
