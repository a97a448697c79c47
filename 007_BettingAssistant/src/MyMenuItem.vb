''' <summary>
''' Item of the tab page's context menu.
''' </summary>
Public Class MyMenuItem
    Inherits MenuItem
End Class
