''' <summary>
''' Runner profit label shown above a ladder of the tab page.
''' </summary>
Public Class LadderRunnerProfitLabel
    Inherits Label
End Class
