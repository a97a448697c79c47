''' <summary>
''' Quick pick list of the tab page. Its items are the eventTreeNode markets to step through.
''' </summary>
Public Class MyListBox
    Inherits ListBox
End Class
