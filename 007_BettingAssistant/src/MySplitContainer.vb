''' <summary>
''' Split container that holds the tab page's ladders in its two panels.
''' </summary>
Public Class MySplitContainer
    Inherits SplitContainer
End Class
