Imports Newtonsoft.Json.Linq

Partial Public Class MyTreeView
    Inherits TreeView

    ''' <summary>
    ''' Every market node of the tree, keyed by its market id (the number after the exchange
    ''' prefix). allHorseRacingNodes and allGreyhoundRacingNodes hold the racing subsets.
    ''' </summary>
    Public allNodes As New Hashtable
    Public allHorseRacingNodes As New Hashtable
    Public allGreyhoundRacingNodes As New Hashtable
    ''' <summary>
    ''' Root of the tree; its children are the sports.
    ''' </summary>
    Public mainNode As eventTreeNode
    Public mySelectedNode As TreeNode
    Public gifFrameCount As Integer
    ''' <summary>
    ''' False while listMarkets runs; lastRefreshSuccess and lastRefreshTime tell how the last run
    ''' ended.
    ''' </summary>
    Public updateComplete As Boolean = True
    Public lastRefreshSuccess As Boolean
    Public lastRefreshTime As Date

    ''' <summary>
    ''' Raised when the tree is scrolled sideways by a tilting mouse wheel.
    ''' </summary>
    Public Event horizMouseWheel()

    Private Const WM_MOUSEHWHEEL As Integer = &H20E

    ''' <summary>
    ''' Exchange country codes shown as the tree's racing country folders.
    ''' </summary>
    Private Shared ReadOnly racingCountries As New Dictionary(Of String, String) From {
        {"GB", "GB"}, {"IE", "IRE"}, {"AU", "AUS"}, {"NZ", "NZL"}, {"AE", "UAE"}, {"ZA", "RSA"},
        {"FR", "FRA"}, {"DE", "GER"}, {"US", "USA"}, {"SE", "SWE"}, {"SG", "SIN"}}

    Protected Overrides Sub WndProc(ByRef m As Message)
        MyBase.WndProc(m)
        If m.Msg = WM_MOUSEHWHEEL Then RaiseEvent horizMouseWheel()
    End Sub

#Region "market list"
    ''' <summary>
    ''' Reloads the whole tree from the exchange's market catalogue on a background thread and
    ''' rebuilds it on the UI thread. updateComplete turns True when it has finished, either way.
    ''' </summary>
    Public Sub listMarkets(ByVal refresh As Boolean)
        If Not refresh And allNodes.Count > 0 Then
            updateComplete = True
            Exit Sub
        End If
        updateComplete = False
        Dim th As New Threading.Thread(AddressOf listMarketsThread)
        th.IsBackground = True
        th.Start()
    End Sub

    Private Sub listMarketsThread()
        Dim success As Boolean = False
        Try
            Dim catalogue As JArray = getMarketCatalogue("{}")
            Dim inPlay As JArray = getMarketCatalogue("{""inPlayOnly"":true}")
            If Not IsNothing(catalogue) Then
                If InvokeRequired Then
                    Invoke(Sub() buildTree(catalogue, inPlay))
                Else
                    buildTree(catalogue, inPlay)
                End If
                success = True
            End If
        Catch ex As Exception
            logDiagnostic(Nothing, "Market tree refresh error: " & ex.ToString, Nothing)
        End Try
        lastRefreshSuccess = success
        lastRefreshTime = Now
        updateComplete = True
    End Sub

    ''' <summary>
    ''' Posts a listMarketCatalogue request with the given filter (a JSON object) and returns the
    ''' catalogue entries, or Nothing when the exchange gave no list.
    ''' </summary>
    Private Function getMarketCatalogue(ByVal filter As String) As JArray
        If IsNothing(apiObj) Then apiObj = New exchAPI
        Dim postData As String = "{""filter"":" & filter &
            ",""marketProjection"":[""EVENT_TYPE"",""EVENT"",""COMPETITION"",""MARKET_START_TIME""],""sort"":""FIRST_TO_START"",""maxResults"":""1000""}"
        Dim response As String = apiObj.doPostData(exchAPI.apiURL & "listMarketCatalogue/", postData, 30000)
        If IsNothing(response) OrElse Not response.TrimStart.StartsWith("[") Then Return Nothing
        Return JArray.Parse(response)
    End Function

    ''' <summary>
    ''' Rebuilds the tree as sport, then competition (or country for racing), then event, then
    ''' market. A market node's path is the path of its event, e.g. "\Horse Racing\GB\Ascot 15th
    ''' Dec", and racing markets show their start time first ("14:30 2m Hcap"). The markets of inPlay
    ''' (the catalogue's in-play ones) are marked in play.
    ''' </summary>
    Private Sub buildTree(ByVal catalogue As JArray, ByVal inPlay As JArray)
        Dim nodesByPath As New Hashtable
        Dim inPlayIds As New HashSet(Of String)(If(inPlay, New JArray).Select(Function(x) x.Value(Of String)("marketId")))
        BeginUpdate()
        Try
            Nodes.Clear()
            allNodes.Clear()
            allHorseRacingNodes.Clear()
            allGreyhoundRacingNodes.Clear()
            mainNode = newNode(0, 0, "Betfair", "", Nothing)
            Nodes.Add(mainNode)

            For Each mkt As JObject In catalogue
                Dim ids() As String = Split(mkt.Value(Of String)("marketId"), ".")
                Dim exchangeId As Integer = CInt(Val(ids(0)))
                Dim sport As String = mkt("eventType").Value(Of String)("name")
                Dim ev As JToken = mkt("event")
                Dim group As String
                Dim groupId As Integer = 0
                Dim country As String = If(ev.Value(Of String)("countryCode"), "")
                If sport = "Horse Racing" Or sport = "Greyhound Racing" Then
                    group = If(racingCountries.ContainsKey(country), racingCountries(country), country)
                ElseIf Not IsNothing(mkt("competition")) Then
                    group = mkt("competition").Value(Of String)("name")
                    groupId = CInt(Val(mkt("competition").Value(Of String)("id")))
                Else
                    group = country
                End If
                If group = "" Then group = "Other"

                Dim sportNode As eventTreeNode = childNode(mainNode, nodesByPath, CInt(Val(mkt("eventType").Value(Of String)("id"))), exchangeId, sport, "")
                ' A group without a competition (a country, or Other) is numbered below 0 in the
                ' order the groups are made, so that getEvents finds each one by its own id.
                If groupId = 0 Then groupId = -(nodesByPath.Count + 1)
                Dim groupNode As eventTreeNode = childNode(sportNode, nodesByPath, groupId, exchangeId, group, "\" & sport)
                Dim eventNode As eventTreeNode = childNode(groupNode, nodesByPath, CInt(Val(ev.Value(Of String)("id"))), exchangeId, ev.Value(Of String)("name"), "\" & sport & "\" & group)

                Dim startTime As Date = mkt.Value(Of Date)("marketStartTime").ToLocalTime
                Dim name As String = mkt.Value(Of String)("marketName")
                If sport = "Horse Racing" Or sport = "Greyhound Racing" Then name = Format(startTime, "HH:mm") & " " & name
                Dim marketNode As eventTreeNode = newNode(CInt(Val(ids(1))), exchangeId, name, eventNode.path & "\" & eventNode.Text, startTime)
                marketNode.bfEvent.parentId = eventNode.bfEvent.eventId
                marketNode.bfEvent.isWinMarket = (mkt.Value(Of String)("marketName").ToUpper.Contains("PLACE") = False)
                marketNode.bfEvent.inPlay = inPlayIds.Contains(mkt.Value(Of String)("marketId"))
                eventNode.Nodes.Add(marketNode)

                allNodes(marketNode.bfEvent.eventId) = marketNode
                If sport = "Horse Racing" Then allHorseRacingNodes(marketNode.bfEvent.eventId) = marketNode
                If sport = "Greyhound Racing" Then allGreyhoundRacingNodes(marketNode.bfEvent.eventId) = marketNode
            Next
            mainNode.Expand()
        Finally
            EndUpdate()
        End Try
    End Sub

    Private Function childNode(ByVal parent As eventTreeNode, ByVal nodesByPath As Hashtable, ByVal id As Integer, ByVal exchangeId As Integer, ByVal name As String, ByVal path As String) As eventTreeNode
        Dim key As String = path & "\" & name
        If nodesByPath.ContainsKey(key) Then Return nodesByPath(key)
        Dim nde As eventTreeNode = newNode(id, exchangeId, name, path, Nothing)
        nde.bfEvent.parentId = parent.bfEvent.eventId
        parent.Nodes.Add(nde)
        nodesByPath.Add(key, nde)
        Return nde
    End Function

    Private Function newNode(ByVal id As Integer, ByVal exchangeId As Integer, ByVal name As String, ByVal path As String, ByVal startTime As Date?) As eventTreeNode
        Dim ev As New BetfairEvent With {.eventId = id, .exchangeId = exchangeId, .eventName = name, .startTime = startTime}
        Dim nde As New eventTreeNode(ev, path)
        nde.Text = name
        Return nde
    End Function
#End Region

#Region "lookups"
    ''' <summary>
    ''' The tree node of a market, or Nothing. With marketOnly False, event and sport nodes of
    ''' that id are found too.
    ''' </summary>
    Public Function getNodeByMarketId(ByVal marketId As Integer, ByVal marketOnly As Boolean) As eventTreeNode
        If allNodes.ContainsKey(marketId) Then Return allNodes(marketId)
        If marketOnly Or IsNothing(mainNode) Then Return Nothing
        Return findNode(mainNode, marketId)
    End Function

    Private Function findNode(ByVal parent As eventTreeNode, ByVal id As Integer) As eventTreeNode
        For Each nde As eventTreeNode In parent.Nodes
            If nde.bfEvent.eventId = id Then Return nde
            Dim found As eventTreeNode = findNode(nde, id)
            If Not IsNothing(found) Then Return found
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' The children of a sport, group or event node, each as seven "|" fields: "M" for a market
    ''' else "E", name, id, start time (a market's own, else the first of the markets below it),
    ''' exchange id, and the market's turn in play and starting price flags, which the tree does
    ''' not hold (""). Nothing when the node is unknown or has none.
    ''' </summary>
    Public Function getEvents(ByVal eventId As Double) As String()
        If IsNothing(mainNode) Then Return Nothing
        Dim parent As eventTreeNode = findNode(mainNode, CInt(eventId))
        If IsNothing(parent) OrElse parent.Nodes.Count = 0 Then Return Nothing
        Dim events(parent.Nodes.Count - 1) As String
        For i = 0 To parent.Nodes.Count - 1
            Dim nde As eventTreeNode = parent.Nodes(i)
            events(i) = String.Join("|", If(nde.bfEvent.startTime.HasValue, "M", "E"), nde.bfEvent.eventName, nde.bfEvent.eventId, Format(firstStart(nde), "s"), nde.bfEvent.exchangeId, "", "")
        Next
        Return events
    End Function

    Private Function firstStart(ByVal nde As eventTreeNode) As Date
        If nde.bfEvent.startTime.HasValue Then Return nde.bfEvent.startTime.Value
        Dim times As New List(Of Date)
        For Each child As eventTreeNode In nde.Nodes
            times.Add(firstStart(child))
        Next
        Return If(times.Count > 0, times.Min, Date.MinValue)
    End Function

    ''' <summary>
    ''' Markets whose path or name contains searchKey (any case) and that start within the window.
    ''' A non-empty path must also be part of the market's path. The tree holds no enabled or
    ''' premium flag, so enabledOnly and premiumOnly select nothing further.
    ''' </summary>
    Public Function searchMarkets(ByVal searchKey As String, ByVal path As String, ByVal enabledOnly As Boolean, ByVal premiumOnly As Boolean, ByVal startFrom As Date, ByVal startBy As Date) As eventTreeNode()
        Dim found As New List(Of eventTreeNode)
        For Each item As DictionaryEntry In allNodes
            Dim nde As eventTreeNode = item.Value
            If InStr((nde.path & "\" & nde.Text).ToUpper, searchKey.ToUpper) = 0 Then Continue For
            If path <> "" AndAlso InStr(nde.path, path) = 0 Then Continue For
            If nde.bfEvent.startTime < startFrom Or nde.bfEvent.startTime > startBy Then Continue For
            found.Add(nde)
        Next
        If found.Count = 0 Then Return Nothing
        Return found.ToArray
    End Function
#End Region

#Region "market list filters"
    Private Function isTodayEvent(ByVal startTime As Date?) As Boolean
        Return startTime.HasValue AndAlso startTime.Value.Date = Today
    End Function

    ''' <summary>
    ''' False when the name contains any of the quick pick exclusion strings (one a line, any
    ''' case), True otherwise.
    ''' </summary>
    Private Function excludeNameIncluding(ByVal name As String) As Boolean
        For Each s As String In Split(Replace(My.Settings.quickPickExcludeText, vbCr, ""), vbLf)
            If Trim(s) <> "" AndAlso InStr(name.ToUpper, Trim(s).ToUpper) <> 0 Then Return False
        Next
        Return True
    End Function

    ''' <summary>
    ''' A market passes when it has a start time and, with filterByTime, starts between fromTime
    ''' and toTime. A non-empty path must be part of the node's path.
    ''' </summary>
    Private Function isDateOk(ByVal nde As eventTreeNode, ByVal path As String, ByVal filterByTime As Boolean, ByVal fromTime As DateTime, ByVal toTime As DateTime) As Boolean
        If Not nde.bfEvent.startTime.HasValue Then Return False
        If path <> "" AndAlso InStr(nde.path, path) = 0 Then Return False
        If filterByTime Then Return nde.bfEvent.startTime.Value >= fromTime And nde.bfEvent.startTime.Value <= toTime
        Return True
    End Function

    ''' <summary>
    ''' Racing markets of one type and country from the exchange's catalogue (marketType and
    ''' country come already quoted, e.g. """WIN""" and """ZA"""), matched to their tree nodes and
    ''' filtered by options, the today-only setting and the name exclusions as the tree lists are.
    ''' </summary>
    Private Function getAllHorseRacingBetfair(ByVal options As String, ByVal marketType As String, ByVal country As String) As eventTreeNode()
        Dim eNodes As New List(Of eventTreeNode)
        Dim fromTime As Date = Today.AddDays(-1)
        Dim filter As String = "{""eventTypeIds"":[""7""],""marketTypeCodes"":[" & marketType & "],""marketCountries"":[" & country & "]" &
            ",""marketStartTime"":{""from"":""" & fromTime.ToUniversalTime.ToString("yyyy-MM-ddTHH:mm:ssZ") & """,""to"":""" & fromTime.AddDays(5).ToUniversalTime.ToString("yyyy-MM-ddTHH:mm:ssZ") & """}}"
        Try
            Dim catalogue As JArray = getMarketCatalogue(filter)
            If IsNothing(catalogue) Then Return Nothing
            For Each mkt As JObject In catalogue
                Dim b As eventTreeNode = getNodeByMarketId(CInt(Val(Split(mkt.Value(Of String)("marketId"), ".")(1))), True)
                If IsNothing(b) Then Continue For

                Dim included As Boolean = (options = "A")
                If My.Settings.quickPickOnlyToday = False Or (My.Settings.quickPickOnlyToday = True And isTodayEvent(b.bfEvent.startTime)) Then included = True
                If options = "T" Then included = CDate(b.bfEvent.startTime) > New Date(Now.Year, Now.Month, Now.Day, 23, 59, 59)
                If included Then included = excludeNameIncluding(b.Text)
                If included Then eNodes.Add(b)
            Next
        Catch ex As Exception
            logDiagnostic(Nothing, "Racing market list error: " & ex.ToString, Nothing)
            Return Nothing
        End Try
        If eNodes.Count = 0 Then Return Nothing
        Return eNodes.ToArray
    End Function

    ''' <summary>
    ''' The second exchange's tree uses the same folders, so its South African lists are read from
    ''' the tree as the tree-based Betfair lists are.
    ''' </summary>
    Private Function getAllRSAHorseRacingWinBetdaq(ByVal options As String, ByVal place As Boolean) As eventTreeNode()
        If place Then Return getAllRSAHorseRacingPlaceBetfair(options)
        Return getAllRSAHorseRacingWinBetfair(options)
    End Function

    ''' <summary>
    ''' In-play "Match Odds" tennis markets of the tree in the time window. The second exchange
    ''' has no score feed, so withScores keeps only the markets already in play.
    ''' </summary>
    Private Function getAllInPlayTennisBetdaq(withScores As Boolean, filterByTime As Boolean, fromTime As DateTime, toTime As DateTime) As eventTreeNode()
        Dim found As New List(Of eventTreeNode)
        For Each itm As DictionaryEntry In allNodes
            Dim nde As eventTreeNode = itm.Value
            If InStr(nde.path, "Tennis") = 0 Or nde.bfEvent.eventName <> "Match Odds" Then Continue For
            If Not isDateOk(nde, "", filterByTime, fromTime, toTime) Then Continue For
            If withScores And Not nde.bfEvent.inPlay Then Continue For
            found.Add(nde)
        Next
        If found.Count = 0 Then Return Nothing
        Return found.ToArray
    End Function
#End Region

    ''' <summary>
    ''' Adds one market to the tab's coupon (goMarket without clearing the coupon), on the UI
    ''' thread, since CouponLoader runs on a worker. The last market ends the coupon load.
    ''' </summary>
    Private Shared Sub addCouponMarket(ByVal tb As betfairTabPage, ByVal nde As eventTreeNode, ByVal marketResp As GetMarketResp)
        MainForm.Invoke(Sub()
                            tb.goMarket(nde, False, False, False, marketResp)
                            If tb.loadCouponProgFrm.ProgressBar1.Value >= tb.loadCouponProgFrm.ProgressBar1.Maximum Then
                                tb.loadCouponProgFrm.Close()
                                tb.couponIsLoading = False
                            End If
                        End Sub)
    End Sub

End Class
