''' <summary>
''' Runner picker of the selection chart: a list of items (each with a selecName) and the index
''' of the one chosen, -1 for none.
''' </summary>
Public Class SelectionCombo
    Inherits UserControl

    Public items As New ArrayList
    Private selectedIndex_ As Integer = -1

    Public Event SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs)

    ''' <summary>
    ''' Setting a different index raises SelectedIndexChanged.
    ''' </summary>
    Public Property SelectedIndex As Integer
        Get
            Return selectedIndex_
        End Get
        Set(value As Integer)
            If selectedIndex_ <> value Then
                selectedIndex_ = value
                RaiseEvent SelectedIndexChanged(Me, EventArgs.Empty)
            End If
        End Set
    End Property
End Class
