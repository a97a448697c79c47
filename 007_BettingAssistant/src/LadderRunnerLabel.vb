''' <summary>
''' Runner name label shown above a ladder of the tab page.
''' </summary>
Public Class LadderRunnerLabel
    Inherits Label
End Class
