' Compares TPDRunner objects so that sorting with this IComparer puts the higher runningOrder
' first.
Imports System.Collections
Public Class tpdRunnerComparer

    Implements IComparer

    Public Function Compare(x As Object, y As Object) As Integer Implements IComparer.Compare

        ' Implements IComparer.Compare
        Dim a As TPDRunner = CType(x, TPDRunner)
        Dim b As TPDRunner = CType(y, TPDRunner)
        ' Comparing b to a reverses the order, so runningOrder 5 sorts before 2.
        Return b.runningOrder.CompareTo(a.runningOrder)

    End Function

End Class
