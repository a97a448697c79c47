''' <summary>
''' Group box of the tab page's panels (left, top and main fill panels).
''' </summary>
Public Class CollapsibleGroupBox
    Inherits GroupBox
End Class
