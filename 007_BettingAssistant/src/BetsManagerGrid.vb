''' <summary>
''' Grid of the bets manager of a tab page.
''' </summary>
Public Class BetsManagerGrid
    Inherits DataGridView

    ''' <summary>
    ''' Tag of the rows that stand for a bet still being placed.
    ''' </summary>
    Public Const pendingTag As String = "Pending"

    ''' <summary>
    ''' Shows a bet whose placement has not answered yet as the top row, and returns that row so
    ''' the placement can take it away again (removePendingBet). Values go to the columns of the
    ''' same name; inPlayBetType is the persistence code of PlaceBets.
    ''' </summary>
    Public Function addPendingBet(ByVal selection As String, ByVal bidType As String, ByVal stake As String, ByVal odds As String, ByVal selecIds As String, ByVal marketId As String, ByVal inPlayBetType As Byte) As DataGridViewRow

        Dim row As New DataGridViewRow
        row.CreateCells(Me)
        row.Tag = pendingTag
        setCell(row, "Selection", selection)
        setCell(row, "BetType", bidType)
        setCell(row, "Stake", stake)
        setCell(row, "Odds", odds)
        setCell(row, "SelectionId", selecIds)
        setCell(row, "MarketId", marketId)
        setCell(row, "Persistence", inPlayBetType)
        setCell(row, "Status", pendingTag)
        Rows.Insert(0, row)
        Return row

    End Function

    ''' <summary>
    ''' Takes away a row that addPendingBet added; a row already gone is ignored.
    ''' </summary>
    Public Sub removePendingBet(ByVal row As DataGridViewRow)

        If Not IsNothing(row) AndAlso row.DataGridView Is Me Then Rows.Remove(row)

    End Sub

    Private Sub setCell(ByVal row As DataGridViewRow, ByVal columnName As String, ByVal value As Object)

        If Columns.Contains(columnName) Then row.Cells(Columns(columnName).Index).Value = value

    End Sub

End Class
