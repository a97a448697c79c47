''' <summary>
''' Counts the bet transactions (placed and updated bets) of the last hour, the figure the exchange
''' charges on, and writes every transaction to the transaction log (Main.transLogForm). The global
''' transCounter is the one instance; callers lock it around each call.
''' </summary>
Public Class TransactionCounter

    ''' <summary>
    ''' Times of the transactions of the last hour, oldest first.
    ''' </summary>
    Private ReadOnly transTimes As New Queue(Of Date)

    ''' <summary>
    ''' Number of transactions in the last hour.
    ''' </summary>
    Public ReadOnly Property currentTransCount As Integer
        Get
            SyncLock transTimes
                dropOlderThanOneHour()
                Return transTimes.Count
            End SyncLock
        End Get
    End Property

    ''' <summary>
    ''' Counts one transaction for each bet of the request req (PlaceExchBets() or UpdateBets())
    ''' and logs it with its result from reqResp (PlaceBetsResp or UpdateBetsResp), described by
    ''' betDescription at the same index. A request that failed as a whole is logged with its
    ''' errorCode for every bet.
    ''' </summary>
    Public Sub updateTransCount(reqResp As Object, req As Object, tb As betfairTabPage, betDescription As String(), responseTime As Integer)
        If IsNothing(req) Then Exit Sub
        For i As Integer = 0 To req.Length - 1
            Dim betRef As String = ""
            Dim result As String
            If IsNothing(reqResp) Then
                result = ""
            ElseIf IsNothing(reqResp.betResults) OrElse i > reqResp.betResults.Length - 1 Then
                result = reqResp.errorCode.ToString
            Else
                betRef = reqResp.betResults(i).betId.ToString
                result = reqResp.betResults(i).resultCode.ToString
            End If
            Dim desc As String = ""
            If Not IsNothing(betDescription) AndAlso i < betDescription.Length Then desc = betDescription(i)
            addTransLog(1, tb, betRef, desc, result, responseTime)
        Next
    End Sub

    ''' <summary>
    ''' Counts transCount transactions (0 for an action that is logged but not charged, such as a
    ''' cancel), writes the entry to the transaction log and shows the new count.
    ''' </summary>
    Public Sub addTransLog(transCount As Integer, tb As betfairTabPage, betRef As String, description As String, result As String, responseTime As Integer)
        Dim count As Integer
        SyncLock transTimes
            For i As Integer = 1 To transCount
                transTimes.Enqueue(Now)
            Next
            dropOlderThanOneHour()
            count = transTimes.Count
        End SyncLock
        Dim market As String = ""
        If Not IsNothing(tb) Then market = tb.currentMarket
        Dim entry As String = Format(Now, "yyyy-MM-dd HH:mm:ss") & vbTab & market & vbTab & betRef & vbTab & description & vbTab & result & vbTab & responseTime.ToString & "ms"
        Try
            If Not IsNothing(MainForm) AndAlso MainForm.IsHandleCreated Then
                MainForm.BeginInvoke(Sub()
                                         MainForm.transLogForm.addEntry(entry)
                                         MainForm.transCount = count
                                         MainForm.TransCounterPanel.Text = "Trans:" & count.ToString
                                     End Sub)
            End If
        Catch ex As Exception
            logDiagnostic(tb, "Transaction log error" & vbCrLf & ex.ToString)
        End Try
    End Sub

    Private Sub dropOlderThanOneHour()
        Dim limit As Date = Now.AddHours(-1)
        Do While transTimes.Count > 0 AndAlso transTimes.Peek < limit
            transTimes.Dequeue()
        Loop
    End Sub

End Class
