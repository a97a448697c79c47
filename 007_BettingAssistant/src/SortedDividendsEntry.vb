''' <summary>
''' Pairs a dividend with an odds index and orders entries by dividend from highest to lowest, so
''' sorting a list of them puts the largest dividend first.
''' </summary>
Public Class SortedDividendsEntry
    Implements IComparable

    Protected dividend_ As Decimal
    Private oddsIndex_ As Integer

    Public Function CompareTo(obj As Object) As Integer Implements System.IComparable.CompareTo
        ' Reversed comparison: with this entry at 2.5 and obj at 3.0 it returns 1, so this entry
        ' sorts after obj.
        Return obj.dividend.CompareTo(dividend_)
    End Function

    Public Property dividend As Decimal
        Get
            Return dividend_
        End Get
        Set(value As Decimal)
            dividend_ = value
        End Set
    End Property

    Public Property oddsIndex As Integer
        Get
            Return oddsIndex_
        End Get
        Set(value As Integer)
            oddsIndex_ = value
        End Set
    End Property

    Public Sub New(dividend As Decimal, oddsIndex As Decimal)
        dividend_ = dividend
        oddsIndex_ = oddsIndex
    End Sub

End Class
