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
End Class
