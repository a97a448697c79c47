''' <summary>
''' My Input Box
''' </summary>
Public Class MyInputBox

End Class
