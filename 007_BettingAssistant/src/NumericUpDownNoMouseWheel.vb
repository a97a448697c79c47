''' <summary>
''' NumericUpDown whose value the mouse wheel does not change.
''' </summary>
Public Class NumericUpDownNoMouseWheel
    Inherits NumericUpDown

    Protected Overrides Sub OnMouseWheel(ByVal e As MouseEventArgs)
        Dim hme As HandledMouseEventArgs = TryCast(e, HandledMouseEventArgs)
        If Not IsNothing(hme) Then hme.Handled = True
    End Sub
End Class
