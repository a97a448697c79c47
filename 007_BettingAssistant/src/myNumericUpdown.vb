''' <summary>
''' NumericUpDown that reports every edit of its text box, before the value is validated.
''' </summary>
Public Class myNumericUpdown
    Inherits NumericUpDown

    Public Event textBoxChanged()

    ''' <summary>
    ''' The text as typed, which may not yet be a valid value.
    ''' </summary>
    Public ReadOnly Property textValue As String
        Get
            Return Text
        End Get
    End Property

    Protected Overrides Sub OnTextChanged(ByVal e As EventArgs)
        MyBase.OnTextChanged(e)
        RaiseEvent textBoxChanged()
    End Sub
End Class
