''' <summary>
''' Form and ratings information of a greyhound race, loaded for the tab page that shows it.
''' </summary>
Public Class GreyhoundInfo
End Class
