''' <summary>
''' Group box that holds the quick pick list of the tab page.
''' </summary>
Public Class MyGroupBox
    Inherits GroupBox
End Class
