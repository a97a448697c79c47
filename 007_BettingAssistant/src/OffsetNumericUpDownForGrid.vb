''' <summary>
''' Shows an explicit "+" before positive values when Minimum is negative; when Minimum is zero or
''' above, reading Text strips any "+" it contains.
''' </summary>
Public Class OffsetNumericUpDownForGrid
    Inherits NumericUpDown
    Public Sub New()
    End Sub
    Public Overrides Property Text As String
        Get
            If Me.Minimum < 0 Then
                Return MyBase.Text
            Else
                Return Replace(MyBase.Text, "+", "")
            End If
        End Get
        Set(value As String)
            If Val(value) > 0 And Me.Minimum < 0 AndAlso Not value.TrimStart().StartsWith("+") Then value = "+" & value
            MyBase.Text = value
        End Set
    End Property
End Class
