''' <summary>
''' Dialog showing a message text with nothing selected, caret at the start.
''' </summary>
Public Class RaldadorMessageBox
    Public Sub setMessage(ByVal t As String)
        TextBox1.Text = t
        TextBox1.Select(0, 0)
    End Sub
End Class
