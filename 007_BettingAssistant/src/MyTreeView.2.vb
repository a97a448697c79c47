' Picks horse-racing event nodes out of the tree's allNodes collection for quick selection, split
' into German and South African meetings and into win and place markets. The country scanners
' share one filter chain: path shape and country segment, a TO BE PLACED text test that separates
' place from win, and a day number in the last path segment checked through containsDay. After
' that come the options flag, the quickPickOnlyToday setting and excludeNameIncluding. Matches are
' appended to a growing array, so callers get Nothing rather than an empty array when no node
' passes. The public RSA functions hand the work to getAllHorseRacingBetfair with a market type
' and country code.
Imports System.IO
Imports System.Text.RegularExpressions
Imports System.Drawing.Drawing2D
Imports System.Runtime.InteropServices
Imports System.Net.Mail
Imports BetfairNG
Imports BetfairNG.RunnerBookEX
Imports Newtonsoft.Json.Linq
Imports Accord
Imports MathNet.Numerics.Statistics

Partial Public Class MyTreeView
    Inherits TreeView

    ''' <summary>
    ''' Returns German win-market nodes dated from yesterday to three days ahead. With options "A" a
    ''' node passes the day-window stage unconditionally. With "T" only events starting after today
    ''' are kept. With any other value the quickPickOnlyToday setting decides.
    ''' </summary>
    Public Function getAllGERHorseRacingWin(ByVal options As String) As eventTreeNode()
        Dim eNodes() As eventTreeNode = Nothing
        Dim ecnt As Integer = -1
        Dim parts() As String
        Dim tomorrow As Date = DateAdd(DateInterval.Day, 1, Now)
        ' Day numbers are bare strings with no leading zero. On the 5th, Format gives "05" and Mid
        ' strips it to "5"; two-digit days such as "15" are left alone. DateAdd carries across
        ' month ends, so on the 31st tomorrow1 becomes "1".
        Dim today$ = Format(Now.Day, "00")
        If today.Length = 2 And Mid(today$, 1, 1) = "0" Then today = Mid(today$, 2)
        Dim tomorrow1$ = Format(DateAdd(DateInterval.Day, 1, Now).Day, "00")
        If tomorrow1.Length = 2 And Mid(tomorrow1$, 1, 1) = "0" Then tomorrow1 = Mid(tomorrow1$, 2)
        Dim yesterday$ = Format(DateAdd(DateInterval.Day, -1, Now).Day, "00")
        If yesterday.Length = 2 And Mid(yesterday$, 1, 1) = "0" Then yesterday = Mid(yesterday$, 2)
        Dim tomorrow2$ = Format(DateAdd(DateInterval.Day, 2, Now).Day, "00")
        If tomorrow2.Length = 2 And Mid(tomorrow2$, 1, 1) = "0" Then tomorrow2 = Mid(tomorrow2$, 2)
        Dim tomorrow3$ = Format(DateAdd(DateInterval.Day, 3, Now).Day, "00")
        If tomorrow3.Length = 2 And Mid(tomorrow3$, 1, 1) = "0" Then tomorrow3 = Mid(tomorrow3$, 2)

        ' Results come out in allNodes' own enumeration order; nothing here sorts them by start
        ' time.
        For Each key In allNodes
            Dim item As DictionaryEntry = key
            Dim b As eventTreeNode = item.Value
            ' With exactly four segments, the "\GER\" test can only match GER as the second or
            ' third segment, and parts(3) is always the last segment, which holds the day text.
            parts = Split(b.path, "\")
            ' VB's And does not short-circuit, so every test runs for every node. b.bfEvent must
            ' therefore be non-Nothing even for paths that already failed the earlier tests. Win
            ' markets are the nodes whose upper-cased text lacks TO BE PLACED.
            If InStr(b.path, "Horse Racing") <> 0 And InStr(b.path, "\GER\") <> 0 And parts.Length = 4 And InStr(b.Text.ToUpper, "TO BE PLACED") = 0 And Not IsNothing(b.bfEvent.startTime) Then
            Else
                GoTo nxt
            End If

            ' The last path segment must contain one of the five day numbers as a whole number (so
            ' the 5th does not match 15 or 25), from yesterday to three days ahead.
            If containsDay(parts(3), today) Or
                     (containsDay(parts(3), today) Or
                       containsDay(parts(3), tomorrow1) Or
                       containsDay(parts(3), yesterday) Or
                       containsDay(parts(3), tomorrow2) Or
                       containsDay(parts(3), tomorrow3)
                      ) Then
            Else
                GoTo nxt
            End If

            ' included starts False and is only raised by the checks below, except that the "T"
            ' branch can also lower it.
            Dim included As Boolean = False

            If options = "A" Then included = True

            ' This test can only switch included on, so it never cancels the "A" option. With the
            ' setting off, every node passes here whatever options holds.
            If My.Settings.quickPickOnlyToday = False Or (My.Settings.quickPickOnlyToday = True And isTodayEvent(b.bfEvent.startTime)) Then included = True

            If options = "T" Then
                ' "T" overrides the earlier checks. Only a start after 23:59:59 today keeps the
                ' node, so today's events are dropped and tomorrow onward are kept.
                If CDate(b.bfEvent.startTime) > New Date(Now.Year, Now.Month, Now.Day, 23, 59, 59) Then included = True Else included = False
            End If

            ' excludeNameIncluding has the final say for nodes still included; its result replaces
            ' the flag, and True keeps the node.
            If included = True Then included = excludeNameIncluding(b.Text)

            If included = True Then
                ' ecnt starts at -1, so the first match lands at index 0. ReDim Preserve grows the
                ' array by one slot per match.
                ecnt = ecnt + 1
                ReDim Preserve eNodes(ecnt)
                eNodes(ecnt) = b
            End If
nxt:
        Next

        Return eNodes
    End Function

    ''' <summary>
    ''' Same as getAllGERHorseRacingWin except that the node text must contain TO BE PLACED. Changes
    ''' to the day window or the options handling need making in both functions to keep win and
    ''' place selections consistent.
    ''' </summary>
    Public Function getAllGERHorseRacingPlace(ByVal options As String) As eventTreeNode()
        Dim eNodes() As eventTreeNode = Nothing
        Dim ecnt As Integer = -1
        Dim parts() As String
        Dim tomorrow As Date = DateAdd(DateInterval.Day, 1, Now)
        Dim today$ = Format(Now.Day, "00")
        If today.Length = 2 And Mid(today$, 1, 1) = "0" Then today = Mid(today$, 2)
        Dim tomorrow1$ = Format(DateAdd(DateInterval.Day, 1, Now).Day, "00")
        If tomorrow1.Length = 2 And Mid(tomorrow1$, 1, 1) = "0" Then tomorrow1 = Mid(tomorrow1$, 2)
        Dim yesterday$ = Format(DateAdd(DateInterval.Day, -1, Now).Day, "00")
        If yesterday.Length = 2 And Mid(yesterday$, 1, 1) = "0" Then yesterday = Mid(yesterday$, 2)
        Dim tomorrow2$ = Format(DateAdd(DateInterval.Day, 2, Now).Day, "00")
        If tomorrow2.Length = 2 And Mid(tomorrow2$, 1, 1) = "0" Then tomorrow2 = Mid(tomorrow2$, 2)
        Dim tomorrow3$ = Format(DateAdd(DateInterval.Day, 3, Now).Day, "00")
        If tomorrow3.Length = 2 And Mid(tomorrow3$, 1, 1) = "0" Then tomorrow3 = Mid(tomorrow3$, 2)

        For Each key In allNodes
            Dim item As DictionaryEntry = key
            Dim b As eventTreeNode = item.Value
            parts = Split(b.path, "\")
            ' The only test that differs from the win scanner: TO BE PLACED must be present.
            If InStr(b.path, "Horse Racing") <> 0 And InStr(b.path, "\GER\") <> 0 And parts.Length = 4 And InStr(b.Text.ToUpper, "TO BE PLACED") <> 0 And Not IsNothing(b.bfEvent.startTime) Then
            Else
                GoTo nxt
            End If

            If containsDay(parts(3), today) Or
                     (containsDay(parts(3), today) Or
                       containsDay(parts(3), tomorrow1) Or
                       containsDay(parts(3), yesterday) Or
                       containsDay(parts(3), tomorrow2) Or
                       containsDay(parts(3), tomorrow3)
                      ) Then
            Else
                GoTo nxt
            End If

            Dim included As Boolean = False

            If options = "A" Then included = True

            If My.Settings.quickPickOnlyToday = False Or (My.Settings.quickPickOnlyToday = True And isTodayEvent(b.bfEvent.startTime)) Then included = True

            If options = "T" Then
                If CDate(b.bfEvent.startTime) > New Date(Now.Year, Now.Month, Now.Day, 23, 59, 59) Then included = True Else included = False
            End If

            If included = True Then included = excludeNameIncluding(b.Text)

            If included = True Then
                ecnt = ecnt + 1
                ReDim Preserve eNodes(ecnt)
                eNodes(ecnt) = b
            End If
nxt:
        Next

        Return eNodes
    End Function

    ''' <summary>
    ''' Public entry for South African win markets.
    ''' </summary>
    Public Function getAllRSAHorseRacingWin(ByVal options As String) As eventTreeNode()
        Dim eNodes() As eventTreeNode

        ' The selector is the constant 1, so the result always comes from the first branch.
        Select Case 1
            Case 1
                ' The doubled quotes pass the quote characters themselves, so the callee receives
                ' "WIN" and "ZA" with their surrounding quotes included.
                eNodes = getAllHorseRacingBetfair(options, """WIN""", """ZA""")
            Case 2
                eNodes = getAllRSAHorseRacingWinBetdaq(options, False)
            Case 3
                eNodes = getAllRSAHorseRacingWinBetdaq(options, False)
            Case Else
                Return Nothing
        End Select
        Return eNodes
    End Function

    ''' <summary>
    ''' Same filter chain as getAllGERHorseRacingWin, with \RSA\ as the required country segment.
    ''' </summary>
    Private Function getAllRSAHorseRacingWinBetfair(ByVal options As String) As eventTreeNode()
        Dim eNodes() As eventTreeNode = Nothing
        Dim ecnt As Integer = -1
        Dim parts() As String
        Dim tomorrow As Date = DateAdd(DateInterval.Day, 1, Now)
        Dim today$ = Format(Now.Day, "00")
        If today.Length = 2 And Mid(today$, 1, 1) = "0" Then today = Mid(today$, 2)
        Dim tomorrow1$ = Format(DateAdd(DateInterval.Day, 1, Now).Day, "00")
        If tomorrow1.Length = 2 And Mid(tomorrow1$, 1, 1) = "0" Then tomorrow1 = Mid(tomorrow1$, 2)
        Dim yesterday$ = Format(DateAdd(DateInterval.Day, -1, Now).Day, "00")
        If yesterday.Length = 2 And Mid(yesterday$, 1, 1) = "0" Then yesterday = Mid(yesterday$, 2)
        Dim tomorrow2$ = Format(DateAdd(DateInterval.Day, 2, Now).Day, "00")
        If tomorrow2.Length = 2 And Mid(tomorrow2$, 1, 1) = "0" Then tomorrow2 = Mid(tomorrow2$, 2)
        Dim tomorrow3$ = Format(DateAdd(DateInterval.Day, 3, Now).Day, "00")
        If tomorrow3.Length = 2 And Mid(tomorrow3$, 1, 1) = "0" Then tomorrow3 = Mid(tomorrow3$, 2)

        For Each key In allNodes
            Dim item As DictionaryEntry = key
            Dim b As eventTreeNode = item.Value
            parts = Split(b.path, "\")
            ' RSA win nodes: four segments, an RSA segment, no TO BE PLACED in the text, and a
            ' start time.
            If InStr(b.path, "Horse Racing") <> 0 And InStr(b.path, "\RSA\") <> 0 And parts.Length = 4 And InStr(b.Text.ToUpper, "TO BE PLACED") = 0 And Not IsNothing(b.bfEvent.startTime) Then
            Else
                GoTo nxt
            End If

            If containsDay(parts(3), today) Or
                     (containsDay(parts(3), today) Or
                       containsDay(parts(3), tomorrow1) Or
                       containsDay(parts(3), yesterday) Or
                       containsDay(parts(3), tomorrow2) Or
                       containsDay(parts(3), tomorrow3)
                      ) Then

            Else
                GoTo nxt
            End If

            Dim included As Boolean = False

            If options = "A" Then included = True

            ' As in the GER scanners, this can only raise included, so with quickPickOnlyToday off
            ' every node that reaches this point passes.
            If My.Settings.quickPickOnlyToday = False Or (My.Settings.quickPickOnlyToday = True And isTodayEvent(b.bfEvent.startTime)) Then included = True

            If options = "T" Then
                If CDate(b.bfEvent.startTime) > New Date(Now.Year, Now.Month, Now.Day, 23, 59, 59) Then included = True Else included = False
            End If

            If included = True Then included = excludeNameIncluding(b.Text)

            If included = True Then
                ecnt = ecnt + 1
                ReDim Preserve eNodes(ecnt)
                eNodes(ecnt) = b
            End If
nxt:
        Next

        Return eNodes
    End Function

    ''' <summary>
    ''' Public entry for South African place markets, which mirrors getAllRSAHorseRacingWin but
    ''' passes the PLACE market type.
    ''' </summary>
    Public Function getAllRSAHorseRacingPlace(ByVal options As String) As eventTreeNode()
        Dim eNodes() As eventTreeNode
        ' The constant selector means only the first branch runs.
        Select Case 1
            Case 1
                ' As in the win entry, the quote characters are part of the strings passed on.
                eNodes = getAllHorseRacingBetfair(options, """PLACE""", """ZA""")
            Case 2
                eNodes = getAllRSAHorseRacingWinBetdaq(options, True)
            Case 3
                eNodes = getAllRSAHorseRacingWinBetdaq(options, True)
            Case Else
                Return Nothing
        End Select
        Return eNodes
    End Function

    ''' <summary>
    ''' Place counterpart of getAllRSAHorseRacingWinBetfair; only the TO BE PLACED test is reversed.
    ''' </summary>
    Private Function getAllRSAHorseRacingPlaceBetfair(ByVal options As String) As eventTreeNode()
        Dim eNodes() As eventTreeNode = Nothing
        Dim ecnt As Integer = -1
        Dim parts() As String
        Dim tomorrow As Date = DateAdd(DateInterval.Day, 1, Now)
        Dim today$ = Format(Now.Day, "00")
        If today.Length = 2 And Mid(today$, 1, 1) = "0" Then today = Mid(today$, 2)
        Dim tomorrow1$ = Format(DateAdd(DateInterval.Day, 1, Now).Day, "00")
        If tomorrow1.Length = 2 And Mid(tomorrow1$, 1, 1) = "0" Then tomorrow1 = Mid(tomorrow1$, 2)
        Dim yesterday$ = Format(DateAdd(DateInterval.Day, -1, Now).Day, "00")
        If yesterday.Length = 2 And Mid(yesterday$, 1, 1) = "0" Then yesterday = Mid(yesterday$, 2)
        Dim tomorrow2$ = Format(DateAdd(DateInterval.Day, 2, Now).Day, "00")
        If tomorrow2.Length = 2 And Mid(tomorrow2$, 1, 1) = "0" Then tomorrow2 = Mid(tomorrow2$, 2)
        Dim tomorrow3$ = Format(DateAdd(DateInterval.Day, 3, Now).Day, "00")
        If tomorrow3.Length = 2 And Mid(tomorrow3$, 1, 1) = "0" Then tomorrow3 = Mid(tomorrow3$, 2)

        For Each key In allNodes
            Dim item As DictionaryEntry = key
            Dim b As eventTreeNode = item.Value
            parts = Split(b.path, "\")
            ' Place nodes are those whose upper-cased text contains TO BE PLACED.
            If InStr(b.path, "Horse Racing") <> 0 And InStr(b.path, "\RSA\") <> 0 And parts.Length = 4 And InStr(b.Text.ToUpper, "TO BE PLACED") <> 0 And Not IsNothing(b.bfEvent.startTime) Then
            Else
                GoTo nxt
            End If

            If containsDay(parts(3), today) Or
                     (containsDay(parts(3), today) Or
                       containsDay(parts(3), tomorrow1) Or
                       containsDay(parts(3), yesterday) Or
                       containsDay(parts(3), tomorrow2) Or
                       containsDay(parts(3), tomorrow3)
                      ) Then
            Else
                GoTo nxt
            End If

            Dim included As Boolean = False

            If options = "A" Then included = True

            If My.Settings.quickPickOnlyToday = False Or (My.Settings.quickPickOnlyToday = True And isTodayEvent(b.bfEvent.startTime)) Then included = True

            If options = "T" Then
                ' Same "T" rule as the other scanners: only events starting after the end of today
                ' survive.
                If CDate(b.bfEvent.startTime) > New Date(Now.Year, Now.Month, Now.Day, 23, 59, 59) Then included = True Else included = False
            End If

            If included = True Then included = excludeNameIncluding(b.Text)

            If included = True Then
                ecnt = ecnt + 1
                ReDim Preserve eNodes(ecnt)
                eNodes(ecnt) = b
            End If
nxt:
        Next

        Return eNodes
    End Function

    ''' <summary>
    ''' True when day occurs in text as a standalone number, with no digit directly before or after
    ''' it. Letters may touch it, so a day written with a suffix still matches.
    ''' </summary>
    Private Function containsDay(ByVal text As String, ByVal day As String) As Boolean
        ' With day "5", the text "Sat 5th" matches because a letter follows the 5. "15th" fails
        ' the lookbehind because 1 precedes the 5, and "25" fails the same way. With day "1", "10"
        ' fails the lookahead because 0 follows the 1.
        Return Regex.IsMatch(text, "(?<!\d)" & Regex.Escape(day) & "(?!\d)")
    End Function

End Class
