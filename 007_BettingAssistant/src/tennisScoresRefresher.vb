Imports System.Threading

''' <summary>
''' Follows live tennis scores through the exchange's scores service: which events have scores
''' (availableEvents, read again every minute) and the state of each subscribed match, polled at
''' the rate of its tab. scoresUpdated is raised with the event id whenever a match's state comes in.
''' </summary>
Partial Public Class tennisScoresRefresher

    Private Const tennisEventTypeId As String = "2"
    Private Const requestTimeout As Integer = 10000

    ''' <summary>
    ''' One followed match: the runners that stand for the home and away player, and the latest
    ''' state the scores service gave (its JSON object, decoded).
    ''' </summary>
    Public Class matchScore
        Public eventId As Integer
        Public homeSelecId As Integer
        Public awaySelecId As Integer
        Public score As Hashtable
        Public lastUpdateSequence As Long = -1
        Friend pollTimer As Timer
    End Class

    ''' <summary>
    ''' Events that have live scores, keyed by the event id as a string; the value is the event's
    ''' status as the service gives it.
    ''' </summary>
    Public availableEvents As Hashtable = Hashtable.Synchronized(New Hashtable)
    ''' <summary>
    ''' The subscribed matches by event id.
    ''' </summary>
    Public matches As Hashtable = Hashtable.Synchronized(New Hashtable)

    Private availableEventsTimer As Timer

    ''' <summary>
    ''' Reads the events that have scores at once, and again every minute.
    ''' </summary>
    Public Sub New()
        refreshAvailableEvents(Nothing)
        availableEventsTimer = New Timer(AddressOf refreshAvailableEvents, Nothing, 60000, 60000)
    End Sub

    ''' <summary>
    ''' Stops reading the available events and polling the matches.
    ''' </summary>
    Public Sub [stop]()
        availableEventsTimer.Dispose()
        SyncLock matches.SyncRoot
            For Each m As matchScore In matches.Values
                If Not IsNothing(m.pollTimer) Then m.pollTimer.Dispose()
            Next
        End SyncLock
    End Sub

    Private Sub refreshAvailableEvents(ByVal state As Object)
        Try
            Dim events As ArrayList = TryCast(exchAPI.callScoresOperation("listAvailableEvents", "{""eventTypeIds"":[""" & tennisEventTypeId & """]}", requestTimeout), ArrayList)
            If IsNothing(events) Then Exit Sub
            Dim found As New Hashtable
            For Each ev As Hashtable In events
                found(CStr(CLng(Val(CStr(ev("eventId")))))) = CStr(ev("eventStatus"))
            Next
            SyncLock availableEvents.SyncRoot
                availableEvents.Clear()
                For Each e As DictionaryEntry In found
                    availableEvents(e.Key) = e.Value
                Next
            End SyncLock
        Catch ex As Exception
            logDiagnostic(Nothing, "Tennis scores: available events error" & vbCrLf & ex.ToString, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Follows the match of eventId, polling its score every refreshRate seconds (at least one);
    ''' selecId1 and selecId2 are the runners of the home and away player. Subscribing again
    ''' changes the runners and the rate.
    ''' </summary>
    Public Sub subscribeEvent(ByVal eventId As Integer, ByVal selecId1 As Integer, ByVal selecId2 As Integer, ByVal refreshRate As Integer)
        Dim m As matchScore
        SyncLock matches.SyncRoot
            m = matches(eventId)
            If IsNothing(m) Then
                m = New matchScore With {.eventId = eventId}
                matches(eventId) = m
            End If
        End SyncLock
        m.homeSelecId = selecId1
        m.awaySelecId = selecId2
        Dim period As Integer = Math.Max(1, refreshRate) * 1000
        If IsNothing(m.pollTimer) Then
            m.pollTimer = New Timer(AddressOf pollScore, m, 0, period)
        Else
            m.pollTimer.Change(0, period)
        End If
    End Sub

    Private Sub pollScore(ByVal state As Object)
        Dim m As matchScore = state
        Try
            Dim results As ArrayList = TryCast(exchAPI.callScoresOperation("listScores", "{""updateKeys"":[{""eventId"":" & m.eventId & ",""lastUpdateSequenceProcessed"":" & m.lastUpdateSequence & "}]}", requestTimeout), ArrayList)
            If IsNothing(results) Then Exit Sub
            For Each r As Hashtable In results
                If CLng(Val(CStr(r("eventId")))) <> m.eventId Then Continue For
                m.score = r
                Dim context As Hashtable = TryCast(r("updateContext"), Hashtable)
                If Not IsNothing(context) AndAlso Not IsNothing(context("updateSequence")) Then m.lastUpdateSequence = CLng(context("updateSequence"))
                RaiseEvent scoresUpdated(m.eventId)
            Next
        Catch ex As Exception
            logDiagnostic(Nothing, "Tennis scores: score of event " & m.eventId & " error" & vbCrLf & ex.ToString, Nothing)
        End Try
    End Sub

End Class
