'Documented here:
'http://www.codeproject.com/Articles/33589/Hosting-a-WinForms-Control-in-a-DataGridView

Public Class SpinEditColumn
    Inherits DataGridViewColumn
    ''' <summary>
    ''' New rows clone this SpinEditCell template, so every cell in the column hosts the spin-edit
    ''' control.
    ''' </summary>
    Public Sub New()
        MyBase.New(New SpinEditCell())
    End Sub

    Public Overrides Property CellTemplate() As DataGridViewCell
        Get
            Return MyBase.CellTemplate
        End Get
        Set(value As DataGridViewCell)
            MyBase.CellTemplate = value
        End Set
    End Property

End Class
