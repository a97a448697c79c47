''' <summary>
''' NumericUpDown that also raises OnValueChanged whenever its value changes.
''' </summary>
Public Class CustomNumericUpDown
    Inherits NumericUpDown

    ''' <summary>
    ''' Shadows the base class's protected OnValueChanged method by name only; the base method still
    ''' runs and raises ValueChanged, which raises this event.
    ''' </summary>
    Public Shadows Event OnValueChanged(ByVal sender As Object, ByVal e As EventArgs)

    Private Sub CustomNumericUpDown_ValueChanged(ByVal sender As Object, ByVal e As EventArgs) Handles Me.ValueChanged
        RaiseEvent OnValueChanged(Me, e)
    End Sub

    ''' <summary>
    ''' A number typed into the box is taken when the box is left, which Mono's NumericUpDown
    ''' does not do by itself.
    ''' </summary>
    Protected Overrides Sub OnLeave(ByVal e As EventArgs)
        ValidateEditText()
        MyBase.OnLeave(e)
    End Sub
End Class
