''' <summary>
''' Panel of the ladder popup window that holds its LadderPanel controls.
''' </summary>
Public Class LadderPopUpPanel
    Inherits Panel
End Class
