''' <summary>
''' The tracking data of races as the tracking feed delivers it: the courses it covers and, for
''' each race, its states by time. The feed's connection fills courses and frames; the course map
''' and the pars chart read them through getTpdCourse and getTpdMarket.
''' </summary>
Public Class TPDStream

    ''' <summary>
    ''' The courses of the feed by course name.
    ''' </summary>
    Public courses As Hashtable = Hashtable.Synchronized(New Hashtable(StringComparer.OrdinalIgnoreCase))
    ''' <summary>
    ''' The states of each race by time, keyed by the feed's market id (or, for a race the feed
    ''' gave no id of its own, by the exchange's market id as a string).
    ''' </summary>
    Public frames As Hashtable = Hashtable.Synchronized(New Hashtable)

    ''' <summary>
    ''' The course of the race of node: the course whose name the node's path holds (the longest
    ''' such name), or Nothing when the feed covers none.
    ''' </summary>
    Public Function getTpdCourse(ByVal node As eventTreeNode) As tpdCourse
        If IsNothing(node) OrElse IsNothing(node.path) Then Return Nothing
        Dim found As tpdCourse = Nothing
        SyncLock courses.SyncRoot
            For Each c As tpdCourse In courses.Values
                If InStr(node.path, c.courseName, CompareMethod.Text) <> 0 Then
                    If IsNothing(found) OrElse c.courseName.Length > found.courseName.Length Then found = c
                End If
            Next
        End SyncLock
        Return found
    End Function

    ''' <summary>
    ''' The state of a race: the latest one, or for a historic market (historicTime set) the last
    ''' one at or before historicTime. Nothing when no state of the race came in.
    ''' </summary>
    Public Function getTpdMarket(ByVal tpdMarketId As String, ByVal marketId As Integer, ByVal historicTime As Date) As TPDMarket
        Dim key As String = If(String.IsNullOrEmpty(tpdMarketId), CStr(marketId), tpdMarketId)
        Dim raceFrames As SortedList(Of Date, TPDMarket) = frames(key)
        If IsNothing(raceFrames) Then Return Nothing
        SyncLock raceFrames
            If raceFrames.Count = 0 Then Return Nothing
            If historicTime = Nothing Then Return raceFrames.Values(raceFrames.Count - 1)
            Dim result As TPDMarket = Nothing
            For i As Integer = 0 To raceFrames.Count - 1
                If raceFrames.Keys(i) > historicTime Then Exit For
                result = raceFrames.Values(i)
            Next
            Return result
        End SyncLock
    End Function

End Class
