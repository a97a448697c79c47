''' <summary>
''' Keeps the response time of every request of one kind (prices or bets), in the order added.
''' </summary>
Public Class ResponseTimesData

    Public Enum reqType
        prices
        bets
    End Enum

    ''' <summary>
    ''' One timed request. Fields the caller has no value for carry -1, "" or an empty date.
    ''' </summary>
    Public Class ResponseTimeEntry
        Public reqTime As DateTime
        Public responseTime As Long
        Public timeout As Integer
        Public requestType As reqType
        Public marketId As Long
        Public selectionId As Long
        Public startTime As DateTime
        Public endTime As DateTime
        Public betId As Long
        Public info As String
        Public amount As Decimal
    End Class

    Public entries As New List(Of ResponseTimeEntry)

    Public Sub addResponseTime(ByVal reqTime As DateTime, ByVal responseTime As Long, ByVal timeout As Integer, ByVal requestType As reqType, ByVal marketId As Long, ByVal selectionId As Long, ByVal startTime As DateTime, ByVal endTime As DateTime, ByVal betId As Long, ByVal info As String, ByVal amount As Decimal)
        Dim entry As New ResponseTimeEntry With {.reqTime = reqTime, .responseTime = responseTime, .timeout = timeout, .requestType = requestType,
            .marketId = marketId, .selectionId = selectionId, .startTime = startTime, .endTime = endTime, .betId = betId, .info = info, .amount = amount}
        SyncLock entries
            entries.Add(entry)
        End SyncLock
    End Sub
End Class
