''' <summary>
''' Read-only contract for an event entry, so consumers cannot set any of its properties through it.
''' </summary>
Public Interface IBfEvent

    ReadOnly Property bspMarket As String
    ReadOnly Property eventId As Integer
    ReadOnly Property eventName As String
    ReadOnly Property exchangeId As Integer
    ReadOnly Property startTime As Date
    ReadOnly Property turnInPlay As String
    ReadOnly Property isMarket As Boolean

End Interface
