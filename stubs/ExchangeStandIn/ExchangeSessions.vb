' A stand-in of the exchange's API for tests and local runs: its sign-in, the session check of
' every other request, and the account, currency, cash-out and scores operations the program
' calls besides the betting ones, answered from the stand-in's state.
Imports System.Globalization
Imports System.IO

Partial Public Class StandInExchange

    ''' <summary>The user name of each session token issued.</summary>
    Private ReadOnly sessions As New Dictionary(Of String, String)
    ''' <summary>The client id of each user name that signed in, given at the first sign-in.</summary>
    Private ReadOnly vendorClientIds As New Dictionary(Of String, String)
    ''' <summary>The automatic cash-out profit level of each market that has one.</summary>
    Private ReadOnly autoCashouts As New Dictionary(Of String, Double)
    ''' <summary>The score of each tennis match that has one, by event id.</summary>
    Private ReadOnly scores As New Dictionary(Of Integer, StandInScore)
    ''' <summary>The user of the request being answered.</summary>
    Private currentUser As String

    ''' <summary>The account's currency.</summary>
    Public currencyCode As String = "GBP"
    ''' <summary>How many units of each currency one GBP is worth.</summary>
    Public ReadOnly currencyRates As New Dictionary(Of String, Double)
    ''' <summary>Where each request's operation is written, when set.</summary>
    Public logWriter As TextWriter

    Private Sub logRequest(ByVal operation As String)
        Dim w As TextWriter = logWriter
        If Not IsNothing(w) Then
            SyncLock w
                w.WriteLine(Date.UtcNow.ToString("HH:mm:ss.fff", CultureInfo.InvariantCulture) & " " & operation)
                w.Flush()
            End SyncLock
        End If
    End Sub

    ''' <summary>
    ''' The interactive sign-in: a form with username and password. Any user with a password gets
    ''' a new session token; an empty user name or password is refused.
    ''' </summary>
    Private Function login(ByVal body As String, ByVal product As String) As Object
        Dim form As New Dictionary(Of String, String)
        For Each pair As String In body.Split("&"c)
            Dim eq As Integer = pair.IndexOf("="c)
            If eq > 0 Then form(Uri.UnescapeDataString(pair.Substring(0, eq).Replace("+", " "))) = Uri.UnescapeDataString(pair.Substring(eq + 1).Replace("+", " "))
        Next
        Dim user As String = If(form.ContainsKey("username"), form("username"), "")
        Dim password As String = If(form.ContainsKey("password"), form("password"), "")
        If user = "" Or password = "" Then
            logRequest("login refused for '" & user & "'")
            Return obj("token", "", "product", If(product, ""), "status", "FAIL", "error", "INVALID_USERNAME_OR_PASSWORD")
        End If
        Dim token As String = Guid.NewGuid.ToString("N")
        sessions(token) = user
        If Not vendorClientIds.ContainsKey(user) Then vendorClientIds(user) = CStr(100001 + vendorClientIds.Count)
        logRequest("login of '" & user & "'")
        Return obj("token", token, "product", If(product, ""), "status", "SUCCESS", "error", "")
    End Function

    ''' <summary>The user of a session token issued here, or Nothing.</summary>
    Private Function sessionUser(ByVal token As String) As String
        SyncLock sync
            If IsNothing(token) OrElse Not sessions.ContainsKey(token) Then Return Nothing
            Return sessions(token)
        End SyncLock
    End Function

    Private Function dispatchAccount(ByVal operation As String, ByVal req As Dictionary(Of String, Object)) As Object
        Select Case operation
            Case "getVendorClientId" : Return vendorClientIds(currentUser)
            Case "getAccountDetails" : Return obj("currencyCode", currencyCode)
            Case "listCurrencyRates" : Return listCurrencyRates(req)
            Case "isCashoutAvailable" : Return marketOpen(CStr(field(req, "marketId")))
            Case "addAutoCashout" : Return addAutoCashout(req)
            Case "cancelAutoCashout" : Return autoCashouts.Remove(If(CStr(field(req, "marketId")), ""))
            Case "listAutoCashout" : Return listAutoCashout(req)
            Case "listAvailableEvents" : Return listAvailableEvents(req)
            Case "listScores" : Return listScores(req)
        End Select
        Return Nothing
    End Function

    ''' <summary>The rates from fromCurrency (GBP by default) to each other currency held.</summary>
    Private Function listCurrencyRates(ByVal req As Dictionary(Of String, Object)) As Object
        Dim from As String = If(CStr(field(req, "fromCurrency")), "GBP")
        Dim fromRate As Double = If(from = "GBP", 1, If(currencyRates.ContainsKey(from), currencyRates(from), 0))
        Dim result As New List(Of Object)
        If fromRate = 0 Then Return result
        If from <> "GBP" Then result.Add(obj("currencyCode", "GBP", "rate", Math.Round(1 / fromRate, 6)))
        For Each r As KeyValuePair(Of String, Double) In currencyRates
            If r.Key <> from Then result.Add(obj("currencyCode", r.Key, "rate", Math.Round(r.Value / fromRate, 6)))
        Next
        Return result
    End Function

    Private Function marketOpen(ByVal marketId As String) As Boolean
        Dim m As StandInMarket = findMarket(marketId)
        Return Not IsNothing(m) AndAlso m.status = "OPEN"
    End Function

    ''' <summary>Sets a market's automatic cash-out at a profit level, if the market is open.</summary>
    Private Function addAutoCashout(ByVal req As Dictionary(Of String, Object)) As Object
        Dim marketId As String = CStr(field(req, "marketId"))
        If Not marketOpen(marketId) Then Return False
        autoCashouts(marketId) = num(field(field(req, "condition"), "profit"))
        Return True
    End Function

    Private Function listAutoCashout(ByVal req As Dictionary(Of String, Object)) As Object
        Dim ids As List(Of String) = strings(req, "marketIds")
        Dim result As New List(Of Object)
        For Each c As KeyValuePair(Of String, Double) In autoCashouts
            If IsNothing(ids) OrElse ids.Contains(c.Key) Then result.Add(obj("marketId", c.Key, "condition", obj("profit", c.Value, "currencyCode", currencyCode)))
        Next
        Return result
    End Function

    ''' <summary>
    ''' The events that have scores, of the asked event types and events, with the status of the
    ''' event (IN_PLAY while a market of it is in play).
    ''' </summary>
    Private Function listAvailableEvents(ByVal req As Dictionary(Of String, Object)) As Object
        Dim types As List(Of String) = strings(req, "eventTypeIds")
        Dim ids As List(Of String) = strings(req, "eventIds")
        Dim result As New List(Of Object)
        For Each s As StandInScore In scores.Values
            Dim ev As Dictionary(Of String, Object) = scoreEvent(s)
            If types IsNot Nothing AndAlso Not types.Contains(CStr(ev("eventTypeId"))) Then Continue For
            If ids IsNot Nothing AndAlso Not ids.Contains(CStr(s.eventId)) Then Continue For
            result.Add(ev)
        Next
        Return result
    End Function

    ''' <summary>The event of a score: its id, its sport (that of its markets) and its status.</summary>
    Private Function scoreEvent(ByVal s As StandInScore) As Dictionary(Of String, Object)
        Dim ms As List(Of StandInMarket) = markets.Where(Function(x) x.eventId = s.eventId).ToList
        Return obj("eventId", s.eventId, "eventTypeId", If(ms.Count > 0, ms(0).eventTypeId, 0), "eventStatus", If(ms.Any(Function(x) x.inPlay), "IN_PLAY", "NOT_STARTED"))
    End Function

    ''' <summary>
    ''' The scores of the events of updateKeys that changed after the key's
    ''' lastUpdateSequenceProcessed (every score held when none is given).
    ''' </summary>
    Private Function listScores(ByVal req As Dictionary(Of String, Object)) As Object
        Dim result As New List(Of Object)
        For Each key As Dictionary(Of String, Object) In If(TryCast(field(req, "updateKeys"), Object()), New Object() {})
            Dim s As StandInScore = Nothing
            If Not scores.TryGetValue(CInt(num(field(key, "eventId"))), s) Then Continue For
            If s.updateSequence <= num(If(field(key, "lastUpdateSequenceProcessed"), -1)) Then Continue For
            Dim d As Dictionary(Of String, Object) = scoreEvent(s)
            d("responseCode") = "OK"
            d("updateContext") = obj("updateSequence", s.updateSequence, "updateType", "SCORE")
            d("score") = obj("home", obj("name", s.homeName, "sets", s.homeSets, "games", s.homeGames, "score", s.homePoints),
                             "away", obj("name", s.awayName, "sets", s.awaySets, "games", s.awayGames, "score", s.awayPoints))
            result.Add(d)
        Next
        Return result
    End Function

    ''' <summary>
    ''' Sets the score of a tennis match: sets, games and points are "home-away", e.g. "1-0",
    ''' "3-2", "15-30".
    ''' </summary>
    Public Sub setScore(ByVal eventId As Integer, ByVal homeName As String, ByVal awayName As String, ByVal sets As String, ByVal games As String, ByVal points As String)
        SyncLock sync
            Dim s As StandInScore = Nothing
            If Not scores.TryGetValue(eventId, s) Then s = New StandInScore With {.eventId = eventId}
            s.homeName = homeName
            s.awayName = awayName
            s.homeSets = sets.Split("-"c)(0) : s.awaySets = sets.Split("-"c)(1)
            s.homeGames = games.Split("-"c)(0) : s.awayGames = games.Split("-"c)(1)
            s.homePoints = points.Split("-"c)(0) : s.awayPoints = points.Split("-"c)(1)
            s.updateSequence += 1
            scores(eventId) = s
        End SyncLock
    End Sub

    ''' <summary>
    ''' Seeds the stand-in from a plain seed file: "M marketId|name|eventTypeId|eventTypeName|eventId|eventName|minutesToStart"
    ''' with, optionally, "|countryCode|venue|competitionId|competitionName|marketType|IN_PLAY|NO_TURN_IN_PLAY|BSP"
    ''' (any may be empty; IN_PLAY marks the market in play, NO_TURN_IN_PLAY one that does not turn
    ''' in play, BSP a starting price market), "R marketId|selectionId|name",
    ''' "O marketId|selectionId|BACK/LAY|price|size", "S eventId|home|away|sets|games|points" (a
    ''' tennis score, each part "home-away") and "X currencyCode|rate from GBP" lines; blank lines
    ''' and lines starting with # are skipped.
    ''' </summary>
    Public Sub loadSeed(ByVal path As String)
        For Each line As String In File.ReadAllLines(path)
            If line.Trim = "" OrElse line.StartsWith("#") Then Continue For
            Dim f() As String = line.Substring(2).Split("|"c)
            Select Case line(0)
                Case "M"c
                    Dim m As StandInMarket = addMarket(f(0), f(1), CInt(f(2)), f(3), CInt(f(4)), f(5), Date.UtcNow.AddMinutes(Double.Parse(f(6), CultureInfo.InvariantCulture)))
                    ReDim Preserve f(14)
                    m.countryCode = If(f(7), "")
                    m.venue = If(f(8), "")
                    m.competitionId = CInt(Val(f(9)))
                    m.competitionName = If(f(10), "")
                    m.marketType = If(f(11), "")
                    m.inPlay = (f(12) = "IN_PLAY")
                    m.turnInPlayEnabled = (f(13) <> "NO_TURN_IN_PLAY")
                    m.bspMarket = (f(14) = "BSP")
                Case "R"c : addRunner(f(0), CLng(f(1)), f(2))
                Case "S"c : setScore(CInt(f(0)), f(1), f(2), f(3), f(4), f(5))
                Case "O"c : addOffer(f(0), CLng(f(1)), f(2), Double.Parse(f(3), CultureInfo.InvariantCulture), Double.Parse(f(4), CultureInfo.InvariantCulture))
                Case "X"c : currencyRates(f(0)) = Double.Parse(f(1), CultureInfo.InvariantCulture)
            End Select
        Next
    End Sub

    ''' <summary>
    ''' Starts a new session for a user without the sign-in, as a test that does not run the
    ''' program's sign-in needs; returns its token.
    ''' </summary>
    Public Function newSession(ByVal user As String) As String
        SyncLock sync
            Dim token As String = Guid.NewGuid.ToString("N")
            sessions(token) = user
            If Not vendorClientIds.ContainsKey(user) Then vendorClientIds(user) = CStr(100001 + vendorClientIds.Count)
            Return token
        End SyncLock
    End Function

End Class
