' Extends TreeView with lookups over event nodes held in the allNodes, allHorseRacingNodes and
' allGreyhoundRacingNodes collections, each entry's Value being an eventTreeNode. addRelatedEvents
' fills a node's relatedEvents list with other nodes that share its last path segment, and usually
' its start time, using a separate match rule for each sport or racing country found in the path.
' getAllInPlayTennis gathers tennis "Match Odds" nodes that pass a date check and, on request,
' have scores available, then hands them to apiObj.filterInPlayMarkets for final filtering. apiObj
' must therefore be set before the tennis lookup runs.
Partial Public Class MyTreeView
    Inherits TreeView


    ''' <summary>
    ''' Only getAllInPlayTennisBetfair uses this, as the object whose filterInPlayMarkets gives the
    ''' final result, so it must be non-null before that call.
    ''' </summary>
    Private apiObj As exchAPI

    ''' <summary>
    ''' Each matching block clears nde.relatedEvents before refilling it, so if a path satisfies
    ''' more than one block, only the last matching block's results remain. InStr returns a 1-based
    ''' position or 0, so a nonzero result means the substring is present. Every candidate's own
    ''' eventId is excluded so a node never relates to itself.
    ''' </summary>
    Public Sub addRelatedEvents(nde As eventTreeNode)
        Dim team() As String
        Dim nextPath As String

        ' Soccer matches on the final path segment, e.g. "...\Soccer\League\A v B" gives nextPath
        ' "A v B", which must also equal the candidate's last segment and start time.
        If InStr(nde.path, "\Soccer") Then
            team = Split(nde.path, "\")
            nextPath = team(team.Length - 1)

            nde.relatedEvents.Clear()
            For Each item As DictionaryEntry In allNodes
                Dim nde1 As eventTreeNode = CType(item.Value, eventTreeNode)
                team = Split(nde1.path, "\")
                ' VB's And evaluates every operand, so all these tests run for each candidate.
                ' Nodes whose path contains "Soccer - Fixtures" are excluded even when name and
                ' time agree.
                If team(team.Length - 1) = nextPath And Not IsNothing(nde1.bfEvent.startTime) And nde.bfEvent.startTime = nde1.bfEvent.startTime And InStr(nde1.path, "Soccer - Fixtures") = 0 _
                        And nde.bfEvent.eventId <> nde1.bfEvent.eventId Then

                    nde.relatedEvents.Add(nde1)

                End If
            Next

        End If


        ' Tennis matches on the last path segment and a non-Nothing start time, but unlike soccer
        ' it does not require the start times to be equal.
        If InStr(nde.path, "\Tennis") Then
            team = Split(nde.path, "\")
            nextPath = team(team.Length - 1)

            nde.relatedEvents.Clear()
            For Each item As DictionaryEntry In allNodes
                Dim nde1 As eventTreeNode = CType(item.Value, eventTreeNode)
                team = Split(nde1.path, "\")
                If team(team.Length - 1) = nextPath And Not IsNothing(nde1.bfEvent.startTime) And InStr(nde1.path, "\Tennis") <> 0 And nde.bfEvent.eventId <> nde1.bfEvent.eventId Then

                    nde.relatedEvents.Add(nde1)

                End If
            Next

        End If


        ' USA horse racing searches only allHorseRacingNodes and needs equal start time, identical
        ' last segment, and both "Horse Racing" and "\USA\" in the candidate path.
        If InStr(nde.path, "Horse Racing") <> 0 And InStr(nde.path, "\USA\") <> 0 Then
            team = Split(nde.path, "\")
            nextPath = team(team.Length - 1)

            nde.relatedEvents.Clear()
            For Each item As DictionaryEntry In allHorseRacingNodes
                Dim nde1 As eventTreeNode = CType(item.Value, eventTreeNode)
                team = Split(nde1.path, "\")
                If nde1.bfEvent.startTime = nde.bfEvent.startTime And
                    InStr(nde1.path, "Horse Racing") <> 0 And team(team.Length - 1) = nextPath And InStr(nde1.path, "\USA\") <> 0 And nde.bfEvent.eventId <> nde1.bfEvent.eventId Then
                    nde.relatedEvents.Add(nde1)
                End If
            Next

        End If

        ' GB races are compared after normalising the last segment on both sides, so names that
        ' differ only by a fixture prefix still match.
        If InStr(nde.path, "Horse Racing") <> 0 And InStr(nde.path, "\GB\") <> 0 And True Then
            team = Split(nde.path, "\")
            nextPath = team(team.Length - 1)
            ' Each Replace removes every occurrence. "(FC) 2m Hcap" becomes "2m Hcap". The
            ' double-space pass runs once, so three spaces shrink to two rather than one.
            nextPath = Replace(nextPath, "(FC) ", "") 'let's deal with the bets365 GB Fixtures
            nextPath = Replace(nextPath, "(F/C) ", "") 'let's deal with the bets365 GB Fixtures
            nextPath = Replace(nextPath, "(RFC) ", "")
            nextPath = Replace(nextPath, "  ", " ")

            nde.relatedEvents.Clear()
            For Each item As DictionaryEntry In allHorseRacingNodes
                Dim nde1 As eventTreeNode = CType(item.Value, eventTreeNode)
                team = Split(nde1.path, "\")
                ' The candidate's segment gets the same four replacements in the same order, so
                ' both sides are normalised identically before the equality test.
                Dim address As String = team(team.Length - 1)
                address = Replace(address, "(FC) ", "") 'let's deal with the bets365 GB Fixtures
                address = Replace(address, "(F/C) ", "") 'let's deal with the bets365 GB Fixtures
                address = Replace(address, "(RFC) ", "")
                address = Replace(address, "  ", " ")
                If nde1.bfEvent.startTime = nde.bfEvent.startTime And
                    InStr(nde1.path, "Horse Racing") <> 0 And InStr(nde1.path, "\GB\") <> 0 And
                    address = nextPath And nde.bfEvent.eventId <> nde1.bfEvent.eventId Then
                    nde.relatedEvents.Add(nde1)
                End If
            Next

        End If


        If InStr(nde.path.ToUpper, "HORSE RACING") <> 0 And (InStr(nde.path.ToUpper, "\UK RACING\") <> 0 Or
                InStr(nde.path.ToUpper, "\IRISH RACING\") <> 0) And False Then
            nde.relatedEvents.Clear()
            For Each item As DictionaryEntry In allHorseRacingNodes
                Dim nde1 As eventTreeNode = CType(item.Value, eventTreeNode)
                If nde1.bfEvent.startTime = nde.bfEvent.startTime And nde.path = nde1.path And nde.bfEvent.eventId <> nde1.bfEvent.eventId Then
                    nde.relatedEvents.Add(nde1)
                End If
            Next

        End If

        ' Irish races compare the whole path rather than just its last segment, so only nodes at
        ' the same tree location with the same start time are related.
        If InStr(nde.path, "Horse Racing") <> 0 And InStr(nde.path, "\IRE\") <> 0 Then
            nde.relatedEvents.Clear()
            For Each item As DictionaryEntry In allHorseRacingNodes
                Dim nde1 As eventTreeNode = CType(item.Value, eventTreeNode)
                If nde1.bfEvent.startTime = nde.bfEvent.startTime And nde.path = nde1.path And nde.bfEvent.eventId <> nde1.bfEvent.eventId Then
                    nde.relatedEvents.Add(nde1)
                End If
            Next

        End If

        ' AUS, NZL, UAE, RSA and FRA all use the same rule: equal start time, equal last segment,
        ' and the same country marker in the candidate's path.
        If InStr(nde.path, "Horse Racing") <> 0 And InStr(nde.path, "\AUS\") <> 0 Then
            team = Split(nde.path, "\")
            nextPath = team(team.Length - 1)

            nde.relatedEvents.Clear()
            For Each item As DictionaryEntry In allHorseRacingNodes
                Dim nde1 As eventTreeNode = CType(item.Value, eventTreeNode)
                team = Split(nde1.path, "\")
                If nde1.bfEvent.startTime = nde.bfEvent.startTime And InStr(nde1.path, "Horse Racing") <> 0 And team(team.Length - 1) = nextPath And InStr(nde1.path, "\AUS\") <> 0 And nde.bfEvent.eventId <> nde1.bfEvent.eventId Then
                    nde.relatedEvents.Add(nde1)
                End If
            Next

        End If

        If InStr(nde.path, "Horse Racing") <> 0 And InStr(nde.path, "\NZL\") <> 0 Then
            team = Split(nde.path, "\")
            nextPath = team(team.Length - 1)

            nde.relatedEvents.Clear()
            For Each item As DictionaryEntry In allHorseRacingNodes
                Dim nde1 As eventTreeNode = CType(item.Value, eventTreeNode)
                team = Split(nde1.path, "\")
                If nde1.bfEvent.startTime = nde.bfEvent.startTime And InStr(nde1.path, "Horse Racing") <> 0 And team(team.Length - 1) = nextPath And InStr(nde1.path, "\NZL\") <> 0 And nde.bfEvent.eventId <> nde1.bfEvent.eventId Then
                    nde.relatedEvents.Add(nde1)
                End If
            Next

        End If

        If InStr(nde.path, "Horse Racing") <> 0 And InStr(nde.path, "\UAE\") <> 0 Then
            team = Split(nde.path, "\")
            nextPath = team(team.Length - 1)

            nde.relatedEvents.Clear()
            For Each item As DictionaryEntry In allHorseRacingNodes
                Dim nde1 As eventTreeNode = CType(item.Value, eventTreeNode)
                team = Split(nde1.path, "\")
                If nde1.bfEvent.startTime = nde.bfEvent.startTime And InStr(nde1.path, "Horse Racing") <> 0 And team(team.Length - 1) = nextPath And InStr(nde1.path, "\UAE\") <> 0 And nde.bfEvent.eventId <> nde1.bfEvent.eventId Then
                    nde.relatedEvents.Add(nde1)
                End If
            Next

        End If

        If InStr(nde.path, "Horse Racing") <> 0 And InStr(nde.path, "\RSA\") <> 0 Then
            team = Split(nde.path, "\")
            nextPath = team(team.Length - 1)

            nde.relatedEvents.Clear()
            For Each item As DictionaryEntry In allHorseRacingNodes
                Dim nde1 As eventTreeNode = CType(item.Value, eventTreeNode)
                team = Split(nde1.path, "\")
                If nde1.bfEvent.startTime = nde.bfEvent.startTime And InStr(nde1.path, "Horse Racing") <> 0 And team(team.Length - 1) = nextPath And InStr(nde1.path, "\RSA\") <> 0 And nde.bfEvent.eventId <> nde1.bfEvent.eventId Then
                    nde.relatedEvents.Add(nde1)
                End If
            Next

        End If

        If InStr(nde.path, "Horse Racing") <> 0 And InStr(nde.path, "\FRA\") <> 0 Then
            team = Split(nde.path, "\")
            nextPath = team(team.Length - 1)

            nde.relatedEvents.Clear()
            For Each item As DictionaryEntry In allHorseRacingNodes
                Dim nde1 As eventTreeNode = CType(item.Value, eventTreeNode)
                team = Split(nde1.path, "\")
                If nde1.bfEvent.startTime = nde.bfEvent.startTime And InStr(nde1.path, "Horse Racing") <> 0 And team(team.Length - 1) = nextPath And InStr(nde1.path, "\FRA\") <> 0 And nde.bfEvent.eventId <> nde1.bfEvent.eventId Then
                    nde.relatedEvents.Add(nde1)
                End If
            Next

        End If

        ' Greyhounds strip only the "(FC) " and "(F/C) " prefixes. Unlike GB horse racing, "(RFC)
        ' " and double spaces stay part of the compared name.
        If InStr(nde.path, "Greyhound Racing") Then
            team = Split(nde.path, "\")
            nextPath = team(team.Length - 1)
            nextPath = Replace(nextPath, "(FC) ", "") 'let's deal with the bets365 GB Fixtures
            nextPath = Replace(nextPath, "(F/C) ", "") 'let's deal with the bets365 GB Fixtures

            nde.relatedEvents.Clear()
            For Each item As DictionaryEntry In allGreyhoundRacingNodes
                Dim nde1 As eventTreeNode = CType(item.Value, eventTreeNode)
                team = Split(nde1.path, "\")
                Dim address As String = team(team.Length - 1)
                address = Replace(address, "(FC) ", "") 'let's deal with the bets365 GB Fixtures
                address = Replace(address, "(F/C) ", "") 'let's deal with the bets365 GB Fixtures
                If nde1.bfEvent.startTime = nde.bfEvent.startTime And InStr(nde1.path, "Greyhound Racing") <> 0 And address = nextPath And nde.bfEvent.eventId <> nde1.bfEvent.eventId Then
                    nde.relatedEvents.Add(nde1)
                End If
            Next

        End If

    End Sub
    ''' <summary>
    ''' The Select selector is the constant 1, so the result always comes from
    ''' getAllInPlayTennisBetfair with the same four arguments.
    ''' </summary>
    Public Function getAllInPlayTennis(withScores As Boolean, filterByTime As Boolean, fromTime As DateTime, toTime As DateTime) As eventTreeNode()
        Select Case 1
            Case 1
                Return getAllInPlayTennisBetfair(withScores, filterByTime, fromTime, toTime)
            Case 2
                Return getAllInPlayTennisBetdaq(withScores, filterByTime, fromTime, toTime)
            Case 3
                Return getAllInPlayTennisBetdaq(withScores, filterByTime, fromTime, toTime)
            Case Else
                Return Nothing
        End Select

    End Function


    ''' <summary>
    ''' One pass over allNodes decides inclusion, and the list is then filtered through apiObj.
    ''' </summary>
    Private Function getAllInPlayTennisBetfair(withScores As Boolean, filterByTime As Boolean, fromTime As DateTime, toTime As DateTime) As eventTreeNode()
        Dim allInPlayTennis() As eventTreeNode = Nothing
        ' count starts at -1 so the first match is stored at index 0. If nothing matches,
        ' allInPlayTennis stays Nothing and is passed on unchanged.
        Dim count As Integer = -1
        Dim include As Boolean
        For Each itm As DictionaryEntry In allNodes

            Dim nde As eventTreeNode = CType(itm.Value, eventTreeNode)
            ' isDateOk decides the first part of inclusion, receiving the time filter flag and
            ' range as given.
            include = isDateOk(nde, "", filterByTime, fromTime, toTime)
            If withScores And include Then
                ' With withScores set, a node that already passed the date check is kept only if
                ' its parentId, as a string, is a key in betfairTennisScores.availableEvents.
                include = exchAPI.betfairTennisScores.availableEvents.ContainsKey(nde.bfEvent.parentId.ToString)
            End If
            ' Only nodes whose eventName is exactly "Match Odds" and whose path contains "Tennis"
            ' are collected.
            If InStr(nde.path, "Tennis") <> 0 And nde.bfEvent.eventName = "Match Odds" And include Then
                count += 1
                ' ReDim Preserve grows the array by one element per match while keeping the
                ' earlier entries, so the array's length always equals count + 1.
                ReDim Preserve allInPlayTennis(count)
                allInPlayTennis(count) = nde
            End If
        Next

        ' The final filter receives the excludeBelowTotalMatched setting and two fixed flags, so
        ' the array returned to callers is whatever filterInPlayMarkets produces from this
        ' candidate list.
        Return apiObj.filterInPlayMarkets(allInPlayTennis, My.Settings.excludeBelowTotalMatched, False, True)


    End Function


End Class
