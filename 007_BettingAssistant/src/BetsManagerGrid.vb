''' <summary>
''' Grid of the bets manager of a tab page.
''' </summary>
Public Class BetsManagerGrid
    Inherits DataGridView
End Class
