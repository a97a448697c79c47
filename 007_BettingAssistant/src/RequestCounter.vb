Imports System.Threading

''' <summary>
''' Counts the requests sent to the exchange (or the responses received) and throttles them: at
''' most the given number a second for one market. The request type is only written to the log.
''' </summary>
Public Class RequestCounter

    Public Enum requestType
        getMarketPricesCompressed
        getCurrentBets
        getBet
        getMarketTradedVolume
        listSelectionTrades
    End Enum

    ''' <summary>
    ''' Times of the requests of the last second, one queue a market ("" for none).
    ''' </summary>
    Private ReadOnly sent As New Dictionary(Of String, Queue(Of Date))
    ''' <summary>
    ''' Times of everything counted in the last second, over all markets.
    ''' </summary>
    Private ReadOnly lastSecond As New Queue(Of Date)

    ''' <summary>
    ''' Waits until one more request for the market keeps its requests of the last second within
    ''' limit, then counts it. A limit of 0 counts without waiting. The lock is held while
    ''' waiting, so the requests of all threads queue behind one another.
    ''' </summary>
    Public Sub getRequestDelay(ByVal reqType As requestType, ByVal limit As Integer, Optional ByVal marketId As String = "")
        SyncLock sent
            If IsNothing(marketId) Then marketId = ""
            If Not sent.ContainsKey(marketId) Then sent.Add(marketId, New Queue(Of Date))
            Dim times As Queue(Of Date) = sent(marketId)
            dropOlderThanOneSecond(times)
            If limit > 0 Then
                Do While times.Count >= limit
                    Dim wait As TimeSpan = times.Peek.AddSeconds(1) - Now
                    If wait > TimeSpan.Zero Then
                        If verboseDiagnostic Then logDiagnostic(Nothing, String.Format("Request throttled for {0} ms: {1} {2}", CInt(wait.TotalMilliseconds), reqType, marketId))
                        Thread.Sleep(wait)
                    End If
                    dropOlderThanOneSecond(times)
                Loop
            End If
            times.Enqueue(Now)
        End SyncLock
        updateExcessCount(Now)
    End Sub

    ''' <summary>
    ''' Counts one request or response at the given time.
    ''' </summary>
    Public Sub updateExcessCount(ByVal time As Date)
        SyncLock lastSecond
            lastSecond.Enqueue(time)
            dropOlderThanOneSecond(lastSecond)
        End SyncLock
    End Sub

    ''' <summary>
    ''' How many were counted in the last second.
    ''' </summary>
    Public ReadOnly Property lastSecExcessCount As Integer
        Get
            SyncLock lastSecond
                dropOlderThanOneSecond(lastSecond)
                Return lastSecond.Count
            End SyncLock
        End Get
    End Property

    Private Shared Sub dropOlderThanOneSecond(ByVal times As Queue(Of Date))
        Dim since As Date = Now.AddSeconds(-1)
        Do While times.Count > 0 AndAlso times.Peek <= since
            times.Dequeue()
        Loop
    End Sub
End Class
