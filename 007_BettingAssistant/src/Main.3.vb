Partial Public Class Main
    Inherits Form

#Region "Menu Items"


#End Region


End Class
