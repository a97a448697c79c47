''' <summary>
''' Course pars chart of a tracked race, shown inside the course map window.
''' </summary>
Public Class CoursePars
    Inherits Form
End Class
