''' <summary>
''' Event arguments that carry one text message, set by the constructor and stored in a public
''' field.
''' </summary>
Public Class MessageEventArgs
    Inherits EventArgs

    Sub New(message As String)
        Me.Message = message
    End Sub
    Public Message As String
End Class
