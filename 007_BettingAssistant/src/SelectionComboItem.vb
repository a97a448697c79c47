''' <summary>
''' One entry of the selection chart's runner picker (SelectionCombo): the runner's name and the
''' details shown under it.
''' </summary>
Public Class SelectionComboItem
    Public selecName As String
    Public jockey As String
    Public trainer As String
    Public clothNumber As Integer
    Public silkName As String

    Public Sub New(selecName_ As String, jockey_ As String, trainer_ As String, clothNumber_ As Integer, silkName_ As String)
        selecName = selecName_
        jockey = jockey_
        trainer = trainer_
        clothNumber = clothNumber_
        silkName = silkName_
    End Sub
End Class
