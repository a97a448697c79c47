' Builds this tab page's quick pick list of markets from one of three sources: the retained list,
' display labels that name market groups, or a "SearchKey:" string that becomes a market tree
' search. autoLoadMarkets picks the source from the retainQuickPickList setting and the altMarket
' argument. Each label or search result goes to addMarkets with a short group key such as "UK WIN"
' or "CUSTOM". For a fresh list, the fields venueCount, reuseTab, addMarketsTab and eventsAdded
' are reset and quickPickList is cleared before any addMarkets call. Whatever the source, the list
' is then checked against currentMarketId and may have all its markets opened in the current tab.
Partial Public Class betfairTabPage
    Inherits TabPage

    ''' <summary>
    ''' The source is chosen in this order: a retained list wins over everything, and a non-empty
    ''' altMarket wins over the markets collection, which is then never read. separateTabs and
    ''' openAllMarketsInCurrentTab are passed on to each label-based addMarkets call. The search
    ''' path sends False for both, though openAllMarketsInCurrentTab still decides the final
    ''' open-all step. Labels must match a Case string exactly. Any other text falls through the
    ''' Select Case with no effect, so a misspelt label adds nothing and raises no error.
    ''' </summary>
    Public Sub autoLoadMarkets(ByVal separateTabs As Boolean, ByVal markets As Specialized.StringCollection, Optional ByVal altMarket As String = "", Optional ByVal openAllMarketsInCurrentTab As Boolean = False)

        ' Any exception ends the method and is written to the diagnostic log. Markets added
        ' before the failure stay in the list, and the check and open-all steps are skipped.
        Try

            ' When this setting is on, markets and altMarket are not read at all. The saved list
            ' is reloaded into this page and sorted, and the fields reset below keep their current
            ' values.
            If My.Settings.retainQuickPickList = False Then

                'remove all previously picked markets
                venueCount = 0
                reuseTab = 0
                addMarketsTab = Nothing
                eventsAdded = False
                quickPickList.clearList()

                ' An empty altMarket means the labels in markets drive the load. Any other value
                ' is either a search string or a single label.
                If altMarket = "" Then

                    ' An empty or missing collection adds nothing. The list stays cleared, and the
                    ' checks after the If still run.
                    If Not IsNothing(markets) AndAlso markets.Count <> 0 Then

                        ' Indexes run from 0 to Count-1, so groups are added in the collection's
                        ' order. A label listed twice calls addMarkets twice with the same key.
                        For Each idx As Integer In Enumerable.Range(0, markets.Count)

                            ' Each label maps to one group key. Horse racing win groups pass
                            ' loadWinAndPlaceInPairs as the third argument. Plain place groups,
                            ' greyhounds, sports and virtual racing pass False, so the pairing
                            ' setting reaches only the groups that send it.
                            Select Case markets(idx)

                                Case "All UK Win (Horse Racing)"

                                    ' Example: "All UK Win (Horse Racing)" with
                                    ' loadWinAndPlaceInPairs True gives addMarkets("UK WIN",
                                    ' separateTabs, True, ...). The matching place label below
                                    ' always sends False.
                                    addMarkets("UK WIN", separateTabs, My.Settings.loadWinAndPlaceInPairs, Nothing, False, "", Nothing, "", openAllMarketsInCurrentTab)

                                Case "All UK Place (Horse Racing)"

                                    addMarkets("UK PLACE", separateTabs, False, Nothing, False, "", Nothing, "", openAllMarketsInCurrentTab)

                                Case "All IRE Win (Horse Racing)"

                                    addMarkets("IRE WIN", separateTabs, My.Settings.loadWinAndPlaceInPairs, Nothing, False, "", Nothing, "", openAllMarketsInCurrentTab)

                                Case "All IRE Place (Horse Racing)"

                                    addMarkets("IRE PLACE", separateTabs, False, Nothing, False, "", Nothing, "", openAllMarketsInCurrentTab)

                                Case "All US Win (Horse Racing)"

                                    addMarkets("US WIN", separateTabs, My.Settings.loadWinAndPlaceInPairs, Nothing, False, "", Nothing, "", openAllMarketsInCurrentTab)

                                Case "All US Place (Horse Racing)"

                                    addMarkets("US PLACE", separateTabs, False, Nothing, False, "", Nothing, "", openAllMarketsInCurrentTab)

                                Case "All US 3 TBP (Horse Racing)"

                                    addMarkets("US 3 TBP", separateTabs, False, Nothing, False, "", Nothing, "", openAllMarketsInCurrentTab)

                                Case "All US 2 TBP (Horse Racing)"

                                    addMarkets("US 2 TBP", separateTabs, False, Nothing, False, "", Nothing, "", openAllMarketsInCurrentTab)

                                Case "All AUS Win (Horse Racing)"

                                    addMarkets("AUS WIN", separateTabs, My.Settings.loadWinAndPlaceInPairs, Nothing, False, "", Nothing, "", openAllMarketsInCurrentTab)

                                Case "All AUS Place (Horse Racing)"

                                    addMarkets("AUS PLACE", separateTabs, False, Nothing, False, "", Nothing, "", openAllMarketsInCurrentTab)

                                Case "All AUS Win Gallops (Horse Racing)"

                                    addMarkets("AUS WIN GALLOPS", separateTabs, My.Settings.loadWinAndPlaceInPairs, Nothing, False, "", Nothing, "", openAllMarketsInCurrentTab)

                                Case "All AUS Win Harness (Horse Racing)"

                                    addMarkets("AUS WIN HARNESS", separateTabs, My.Settings.loadWinAndPlaceInPairs, Nothing, False, "", Nothing, "", openAllMarketsInCurrentTab)

                                Case "All AUS Place Gallops (Horse Racing)"

                                    ' The AUS gallops and harness groups pass the pairing setting
                                    ' even for their place groups, while the plain AUS PLACE group
                                    ' above sends False.
                                    addMarkets("AUS PLACE GALLOPS", separateTabs, My.Settings.loadWinAndPlaceInPairs, Nothing, False, "", Nothing, "", openAllMarketsInCurrentTab)

                                Case "All AUS Place Harness (Horse Racing)"

                                    addMarkets("AUS PLACE HARNESS", separateTabs, My.Settings.loadWinAndPlaceInPairs, Nothing, False, "", Nothing, "", openAllMarketsInCurrentTab)

                                Case "All NZL Win (Horse Racing)"

                                    ' In this loop every plain "Win (Horse Racing)" label from NZL
                                    ' through SIN passes the pairing setting. For these groups,
                                    ' the setting is therefore honoured only when they arrive in
                                    ' the markets collection.
                                    addMarkets("NZL WIN", separateTabs, My.Settings.loadWinAndPlaceInPairs, Nothing, False, "", Nothing, "", openAllMarketsInCurrentTab)

                                Case "All NZL Place (Horse Racing)"

                                    addMarkets("NZL PLACE", separateTabs, False, Nothing, False, "", Nothing, "", openAllMarketsInCurrentTab)

                                Case "All NZL Win Gallops (Horse Racing)"

                                    addMarkets("NZL WIN GALLOPS", separateTabs, My.Settings.loadWinAndPlaceInPairs, Nothing, False, "", Nothing, "", openAllMarketsInCurrentTab)

                                Case "All NZL Win Harness (Horse Racing)"

                                    addMarkets("NZL WIN HARNESS", separateTabs, My.Settings.loadWinAndPlaceInPairs, Nothing, False, "", Nothing, "", openAllMarketsInCurrentTab)

                                Case "All RSA Win (Horse Racing)"

                                    addMarkets("RSA WIN", separateTabs, My.Settings.loadWinAndPlaceInPairs, Nothing, False, "", Nothing, "", openAllMarketsInCurrentTab)

                                Case "All RSA Place (Horse Racing)"

                                    addMarkets("RSA PLACE", separateTabs, False, Nothing, False, "", Nothing, "", openAllMarketsInCurrentTab)

                                Case "All UAE Win (Horse Racing)"

                                    addMarkets("UAE WIN", separateTabs, My.Settings.loadWinAndPlaceInPairs, Nothing, False, "", Nothing, "", openAllMarketsInCurrentTab)

                                Case "All UAE Place (Horse Racing)"

                                    addMarkets("UAE PLACE", separateTabs, False, Nothing, False, "", Nothing, "", openAllMarketsInCurrentTab)

                                Case "All FRA Win (Horse Racing)"

                                    addMarkets("FRA WIN", separateTabs, My.Settings.loadWinAndPlaceInPairs, Nothing, False, "", Nothing, "", openAllMarketsInCurrentTab)

                                Case "All FRA Place (Horse Racing)"

                                    addMarkets("FRA PLACE", separateTabs, False, Nothing, False, "", Nothing, "", openAllMarketsInCurrentTab)

                                Case "All GER Win (Horse Racing)"

                                    addMarkets("GER WIN", separateTabs, My.Settings.loadWinAndPlaceInPairs, Nothing, False, "", Nothing, "", openAllMarketsInCurrentTab)

                                Case "All GER Place (Horse Racing)"

                                    addMarkets("GER PLACE", separateTabs, False, Nothing, False, "", Nothing, "", openAllMarketsInCurrentTab)

                                Case "All SWE Win (Horse Racing)"

                                    addMarkets("SWE WIN", separateTabs, My.Settings.loadWinAndPlaceInPairs, Nothing, False, "", Nothing, "", openAllMarketsInCurrentTab)

                                Case "All SWE Place (Horse Racing)"

                                    addMarkets("SWE PLACE", separateTabs, False, Nothing, False, "", Nothing, "", openAllMarketsInCurrentTab)

                                Case "All SIN Win (Horse Racing)"

                                    addMarkets("SIN WIN", separateTabs, My.Settings.loadWinAndPlaceInPairs, Nothing, False, "", Nothing, "", openAllMarketsInCurrentTab)

                                Case "All SIN Place (Horse Racing)"

                                    addMarkets("SIN PLACE", separateTabs, False, Nothing, False, "", Nothing, "", openAllMarketsInCurrentTab)

                                Case "All UK Win (Greyhounds)"

                                    ' Greyhound groups never pass the pairing setting, and that
                                    ' includes the BAGS, time-of-day, televised and forecast
                                    ' variants.
                                    addMarkets("GREYHOUNDS WIN", separateTabs, False, Nothing, False, "", Nothing, "", openAllMarketsInCurrentTab)

                                Case "All UK Place (Greyhounds)"

                                    addMarkets("GREYHOUNDS PLACE", separateTabs, False, Nothing, False, "", Nothing, "", openAllMarketsInCurrentTab)

                                Case "All UK Win (Greyhounds BAGS)"

                                    addMarkets("GREYHOUNDS WIN BAGS", separateTabs, False, Nothing, False, "", Nothing, "", openAllMarketsInCurrentTab)

                                Case "All UK Win (Greyhounds Evening)"

                                    addMarkets("GREYHOUNDS WIN EVENING", separateTabs, False, Nothing, False, "", Nothing, "", openAllMarketsInCurrentTab)

                                Case "All UK Win (Greyhounds Morning)"

                                    addMarkets("GREYHOUNDS WIN MORNING", separateTabs, False, Nothing, False, "", Nothing, "", openAllMarketsInCurrentTab)

                                Case "All UK Win (Greyhounds Afternoon)"

                                    addMarkets("GREYHOUNDS WIN AFTERNOON", separateTabs, False, Nothing, False, "", Nothing, "", openAllMarketsInCurrentTab)

                                Case "All UK Win (Greyhounds Televised)"

                                    addMarkets("GREYHOUNDS WIN TELEVISED", separateTabs, False, Nothing, False, "", Nothing, "", openAllMarketsInCurrentTab)

                                Case "All UK Forecast (Greyhounds)"

                                    addMarkets("GREYHOUNDS FC", separateTabs, False, Nothing, False, "", Nothing, "", openAllMarketsInCurrentTab)

                                Case "All AUS Win (Greyhounds)"

                                    addMarkets("AUS GREYHOUNDS WIN", separateTabs, False, Nothing, False, "", Nothing, "", openAllMarketsInCurrentTab)

                                Case "All AUS Place (Greyhounds)"

                                    addMarkets("AUS GREYHOUNDS PLACE", separateTabs, False, Nothing, False, "", Nothing, "", openAllMarketsInCurrentTab)

                                Case "All NZ Win (Greyhounds)"

                                    addMarkets("NZ GREYHOUNDS WIN", separateTabs, False, Nothing, False, "", Nothing, "", openAllMarketsInCurrentTab)

                                Case "All NZ Place (Greyhounds)"

                                    addMarkets("NZ GREYHOUNDS PLACE", separateTabs, False, Nothing, False, "", Nothing, "", openAllMarketsInCurrentTab)

                                Case "All in play soccer match odds"

                                    ' The sports groups send the same fixed arguments as the
                                    ' greyhound groups; only their key differs.
                                    addMarkets("SOCCER", separateTabs, False, Nothing, False, "", Nothing, "", openAllMarketsInCurrentTab)

                                Case "All in play soccer correct score"

                                    addMarkets("SOCCER CS", separateTabs, False, Nothing, False, "", Nothing, "", openAllMarketsInCurrentTab)

                                Case "All in play soccer over/under 2.5 goals"

                                    addMarkets("SOCCER OVER/UNDER 2.5", separateTabs, False, Nothing, False, "", Nothing, "", openAllMarketsInCurrentTab)

                                Case "All in play tennis match odds"

                                    addMarkets("TENNIS", separateTabs, False, Nothing, False, "", Nothing, "", openAllMarketsInCurrentTab)

                                Case "All in play tennis match odds (scores available)"

                                    ' This uses the same "TENNIS" key as the case above. The True
                                    ' fifth argument is the only difference between the two
                                    ' labels.
                                    addMarkets("TENNIS", separateTabs, False, Nothing, True, "", Nothing, "", openAllMarketsInCurrentTab)

                                Case "Horse Racing - Virtual"

                                    addMarkets("VIRTUAL RACING", separateTabs, False, Nothing, False, "", Nothing, "", openAllMarketsInCurrentTab)

                                Case "All in play MLB Baseball match odds"

                                    ' This is the last case. With no Case Else, an unrecognised
                                    ' label is skipped silently and the loop goes on to the next
                                    ' entry.
                                    addMarkets("MLB BASEBALL", separateTabs, False, Nothing, False, "", Nothing, "", openAllMarketsInCurrentTab)

                            End Select

                        Next

                    End If

                ElseIf Mid(altMarket, 1, 10) = "SearchKey:" Then

                    'we have a searchkey

                    Dim searchKey As String = Mid(altMarket, 11)
                    ' These are the defaults when the search string has no flags: enabled markets
                    ' only, with no premium-only restriction.
                    Dim enabledOnly As Boolean = True
                    Dim premiumOnly As Boolean = False

                    ' The text after "SearchKey:" is split on underscores into key, enabled flag
                    ' and premium flag. Example: "SearchKey:abc_N_Y" gives searchKey "abc",
                    ' enabledOnly False and premiumOnly True. "SearchKey:abc" keeps the defaults
                    ' True and False.
                    Dim splitSearchStr() As String = Split(searchKey, "_")

                    ' With no underscore the whole text after the prefix stays as the key and both
                    ' flags keep their defaults.
                    If splitSearchStr.Length > 1 Then
                        ' A flag counts as set only when it is "Y" in either case; any other text,
                        ' including an empty part, clears it. Only the first part is kept as the
                        ' key. So "my_key_Y" searches for "my", reads "key" as the enabled flag
                        ' (False) and reads "Y" as the premium flag (True).
                        enabledOnly = (splitSearchStr(1).ToUpper = "Y")
                        searchKey = splitSearchStr(0)
                    End If

                    ' With exactly two parts, such as "abc_Y", premiumOnly keeps its default
                    ' False. Any parts after the third are ignored.
                    If splitSearchStr.Length > 2 Then
                        premiumOnly = (splitSearchStr(2).ToUpper = "Y")
                    End If

                    ' The window starts at midnight today by the local clock, so markets that
                    ' started earlier today still fall inside it.
                    Dim marketStartFrom As Date = New Date(Now.Year, Now.Month, Now.Day, 0, 0, 0)

                    Dim marketStartBy As Date

                    ' With quickPickOnlyToday on, the window closes one second before the next
                    ' midnight, so it covers today only.
                    If My.Settings.quickPickOnlyToday = True Then
                        marketStartBy = New Date(Now.Year, Now.Month, Now.Day, 23, 59, 59)
                    Else
                        ' Otherwise the window ends 100 days after today's midnight: starting at
                        ' 00:00 on day 1, it ends at 00:00 on day 101.
                        marketStartBy = DateAdd(DateInterval.Day, 100, marketStartFrom)
                    End If

                    ' Results come from the market tree held by the main form's market selection
                    ' window, filtered by the parsed key, both flags and the date window.
                    Dim searchMarkets() As eventTreeNode = MainForm.selectMarketTreeFrm.selectMarketTree.searchMarkets(searchKey, "", enabledOnly, premiumOnly, marketStartFrom, marketStartBy)

                    ' The found nodes go in as one "CUSTOM" group, with separate tabs, pairing and
                    ' the last argument all False whatever the caller passed.
                    ' openAllMarketsInCurrentTab still applies at the end of the method.
                    addMarkets("CUSTOM", False, False, searchMarkets, False, "", Nothing, "", False)

                Else

                    ' A single label is handled here. The loop's labels are accepted, plus two
                    ' combined UK/IRE labels that the loop does not recognise.
                    Select Case altMarket

                        Case "All UK Win (Horse Racing)"

                            addMarkets("UK WIN", separateTabs, My.Settings.loadWinAndPlaceInPairs, Nothing, False, "", Nothing, "", openAllMarketsInCurrentTab)

                        Case "All UK Place (Horse Racing)"

                            addMarkets("UK PLACE", separateTabs, False, Nothing, False, "", Nothing, "", openAllMarketsInCurrentTab)

                        Case "All IRE Win (Horse Racing)"

                            addMarkets("IRE WIN", separateTabs, My.Settings.loadWinAndPlaceInPairs, Nothing, False, "", Nothing, "", openAllMarketsInCurrentTab)

                        Case "All IRE Place (Horse Racing)"

                            addMarkets("IRE PLACE", separateTabs, False, Nothing, False, "", Nothing, "", openAllMarketsInCurrentTab)

                        Case "All US Win (Horse Racing)"

                            addMarkets("US WIN", separateTabs, My.Settings.loadWinAndPlaceInPairs, Nothing, False, "", Nothing, "", openAllMarketsInCurrentTab)

                        Case "All US Place (Horse Racing)"

                            addMarkets("US PLACE", separateTabs, False, Nothing, False, "", Nothing, "", openAllMarketsInCurrentTab)

                        Case "All US 3 TBP (Horse Racing)"

                            addMarkets("US 3 TBP", separateTabs, False, Nothing, False, "", Nothing, "", openAllMarketsInCurrentTab)

                        Case "All US 2 TBP (Horse Racing)"

                            addMarkets("US 2 TBP", separateTabs, False, Nothing, False, "", Nothing, "", openAllMarketsInCurrentTab)

                        Case "All AUS Win (Horse Racing)"

                            addMarkets("AUS WIN", separateTabs, My.Settings.loadWinAndPlaceInPairs, Nothing, False, "", Nothing, "", openAllMarketsInCurrentTab)

                        ' The case order differs from the loop, with gallops and harness before
                        ' AUS PLACE. This has no effect, since each label matches exactly one
                        ' case.
                        Case "All AUS Win Gallops (Horse Racing)"

                            addMarkets("AUS WIN GALLOPS", separateTabs, My.Settings.loadWinAndPlaceInPairs, Nothing, False, "", Nothing, "", openAllMarketsInCurrentTab)

                        Case "All AUS Win Harness (Horse Racing)"

                            addMarkets("AUS WIN HARNESS", separateTabs, My.Settings.loadWinAndPlaceInPairs, Nothing, False, "", Nothing, "", openAllMarketsInCurrentTab)

                        Case "All AUS Place Gallops (Horse Racing)"

                            addMarkets("AUS PLACE GALLOPS", separateTabs, My.Settings.loadWinAndPlaceInPairs, Nothing, False, "", Nothing, "", openAllMarketsInCurrentTab)

                        Case "All AUS Place Harness (Horse Racing)"

                            addMarkets("AUS PLACE HARNESS", separateTabs, My.Settings.loadWinAndPlaceInPairs, Nothing, False, "", Nothing, "", openAllMarketsInCurrentTab)

                        Case "All AUS Place (Horse Racing)"

                            addMarkets("AUS PLACE", separateTabs, False, Nothing, False, "", Nothing, "", openAllMarketsInCurrentTab)

                        Case "All NZL Win (Horse Racing)"

                            ' From a single label, plain NZL WIN and the RSA, UAE, FRA, GER, SWE
                            ' and SIN win groups send False. They ignore loadWinAndPlaceInPairs
                            ' here, even though the loop passes it for the same labels.
                            addMarkets("NZL WIN", separateTabs, False, Nothing, False, "", Nothing, "", openAllMarketsInCurrentTab)

                        Case "All NZL Place (Horse Racing)"

                            addMarkets("NZL PLACE", separateTabs, False, Nothing, False, "", Nothing, "", openAllMarketsInCurrentTab)

                        Case "All NZL Win Gallops (Horse Racing)"

                            addMarkets("NZL WIN GALLOPS", separateTabs, My.Settings.loadWinAndPlaceInPairs, Nothing, False, "", Nothing, "", openAllMarketsInCurrentTab)

                        Case "All NZL Win Harness (Horse Racing)"

                            addMarkets("NZL WIN HARNESS", separateTabs, My.Settings.loadWinAndPlaceInPairs, Nothing, False, "", Nothing, "", openAllMarketsInCurrentTab)

                        Case "All RSA Win (Horse Racing)"

                            addMarkets("RSA WIN", separateTabs, False, Nothing, False, "", Nothing, "", openAllMarketsInCurrentTab)

                        Case "All RSA Place (Horse Racing)"

                            addMarkets("RSA PLACE", separateTabs, False, Nothing, False, "", Nothing, "", openAllMarketsInCurrentTab)

                        Case "All UAE Win (Horse Racing)"

                            addMarkets("UAE WIN", separateTabs, False, Nothing, False, "", Nothing, "", openAllMarketsInCurrentTab)

                        Case "All UAE Place (Horse Racing)"

                            addMarkets("UAE PLACE", separateTabs, False, Nothing, False, "", Nothing, "", openAllMarketsInCurrentTab)

                        Case "All FRA Win (Horse Racing)"

                            addMarkets("FRA WIN", separateTabs, False, Nothing, False, "", Nothing, "", openAllMarketsInCurrentTab)

                        Case "All FRA Place (Horse Racing)"

                            addMarkets("FRA PLACE", separateTabs, False, Nothing, False, "", Nothing, "", openAllMarketsInCurrentTab)

                        Case "All GER Win (Horse Racing)"

                            addMarkets("GER WIN", separateTabs, False, Nothing, False, "", Nothing, "", openAllMarketsInCurrentTab)

                        Case "All GER Place (Horse Racing)"

                            addMarkets("GER PLACE", separateTabs, False, Nothing, False, "", Nothing, "", openAllMarketsInCurrentTab)

                        Case "All SWE Win (Horse Racing)"

                            addMarkets("SWE WIN", separateTabs, False, Nothing, False, "", Nothing, "", openAllMarketsInCurrentTab)

                        Case "All SWE Place (Horse Racing)"

                            addMarkets("SWE PLACE", separateTabs, False, Nothing, False, "", Nothing, "", openAllMarketsInCurrentTab)

                        Case "All SIN Win (Horse Racing)"

                            addMarkets("SIN WIN", separateTabs, False, Nothing, False, "", Nothing, "", openAllMarketsInCurrentTab)

                        Case "All SIN Place (Horse Racing)"

                            addMarkets("SIN PLACE", separateTabs, False, Nothing, False, "", Nothing, "", openAllMarketsInCurrentTab)

                        Case "All UK Win (Greyhounds)"

                            addMarkets("GREYHOUNDS WIN", separateTabs, False, Nothing, False, "", Nothing, "", openAllMarketsInCurrentTab)

                        Case "All UK Place (Greyhounds)"

                            addMarkets("GREYHOUNDS PLACE", separateTabs, False, Nothing, False, "", Nothing, "", openAllMarketsInCurrentTab)

                        Case "All UK Win (Greyhounds BAGS)"

                            addMarkets("GREYHOUNDS WIN BAGS", separateTabs, False, Nothing, False, "", Nothing, "", openAllMarketsInCurrentTab)

                        Case "All UK Win (Greyhounds Evening)"

                            addMarkets("GREYHOUNDS WIN EVENING", separateTabs, False, Nothing, False, "", Nothing, "", openAllMarketsInCurrentTab)

                        Case "All UK Win (Greyhounds Morning)"

                            addMarkets("GREYHOUNDS WIN MORNING", separateTabs, False, Nothing, False, "", Nothing, "", openAllMarketsInCurrentTab)

                        Case "All UK Win (Greyhounds Afternoon)"

                            addMarkets("GREYHOUNDS WIN AFTERNOON", separateTabs, False, Nothing, False, "", Nothing, "", openAllMarketsInCurrentTab)

                        Case "All UK Win (Greyhounds Televised)"

                            addMarkets("GREYHOUNDS WIN TELEVISED", separateTabs, False, Nothing, False, "", Nothing, "", openAllMarketsInCurrentTab)

                        Case "All UK Forecast (Greyhounds)"

                            addMarkets("GREYHOUNDS FC", separateTabs, False, Nothing, False, "", Nothing, "", openAllMarketsInCurrentTab)

                        Case "All AUS Win (Greyhounds)"

                            addMarkets("AUS GREYHOUNDS WIN", separateTabs, False, Nothing, False, "", Nothing, "", openAllMarketsInCurrentTab)

                        Case "All AUS Place (Greyhounds)"

                            addMarkets("AUS GREYHOUNDS PLACE", separateTabs, False, Nothing, False, "", Nothing, "", openAllMarketsInCurrentTab)

                        Case "All NZ Win (Greyhounds)"

                            addMarkets("NZ GREYHOUNDS WIN", separateTabs, False, Nothing, False, "", Nothing, "", openAllMarketsInCurrentTab)

                        Case "All NZ Place (Greyhounds)"

                            addMarkets("NZ GREYHOUNDS PLACE", separateTabs, False, Nothing, False, "", Nothing, "", openAllMarketsInCurrentTab)

                        ' A combined label makes two addMarkets calls, UK first and then IRE, both
                        ' with the same tab, pairing and open-all arguments. Inside the markets
                        ' collection this label would match no case and be skipped.
                        Case "All UK/IRE Win (Horse Racing)"

                            addMarkets("UK WIN", separateTabs, My.Settings.loadWinAndPlaceInPairs, Nothing, False, "", Nothing, "", openAllMarketsInCurrentTab)
                            addMarkets("IRE WIN", separateTabs, My.Settings.loadWinAndPlaceInPairs, Nothing, False, "", Nothing, "", openAllMarketsInCurrentTab)

                        Case "All UK/IRE Place (Horse Racing)"

                            ' This is the place version of the combined label: UK again before
                            ' IRE, and never with the pairing setting.
                            addMarkets("UK PLACE", separateTabs, False, Nothing, False, "", Nothing, "", openAllMarketsInCurrentTab)
                            addMarkets("IRE PLACE", separateTabs, False, Nothing, False, "", Nothing, "", openAllMarketsInCurrentTab)

                        Case "All in play soccer match odds"

                            addMarkets("SOCCER", separateTabs, False, Nothing, False, "", Nothing, "", openAllMarketsInCurrentTab)

                        Case "All in play soccer correct score"

                            addMarkets("SOCCER CS", separateTabs, False, Nothing, False, "", Nothing, "", openAllMarketsInCurrentTab)

                        Case "All in play soccer over/under 2.5 goals"

                            addMarkets("SOCCER OVER/UNDER 2.5", separateTabs, False, Nothing, False, "", Nothing, "", openAllMarketsInCurrentTab)

                        Case "All in play tennis match odds"

                            addMarkets("TENNIS", separateTabs, False, Nothing, False, "", Nothing, "", openAllMarketsInCurrentTab)

                        Case "All in play tennis match odds (scores available)"

                            ' As in the loop, this label differs from plain tennis only by the
                            ' True fifth argument.
                            addMarkets("TENNIS", separateTabs, False, Nothing, True, "", Nothing, "", openAllMarketsInCurrentTab)

                        Case "Horse Racing - Virtual"

                            addMarkets("VIRTUAL RACING", separateTabs, False, Nothing, False, "", Nothing, "", openAllMarketsInCurrentTab)

                        Case "All in play MLB Baseball match odds"

                            ' With no Case Else here either, an unknown single label leaves the
                            ' newly cleared list empty, and execution moves on to the check below.
                            addMarkets("MLB BASEBALL", separateTabs, False, Nothing, False, "", Nothing, "", openAllMarketsInCurrentTab)

                    End Select

                End If

            Else

                quickPickList.loadList(Me, "")

                ' The sort runs right after loadList, so it works on the reloaded entries before
                ' they are checked against the current market.
                sortQuickPickList()

            End If

            ' This runs after every path that completes, whether retained, label or search, using
            ' the page's current market. It is skipped only when an earlier step throws.
            checkQuickPickList(currentMarketId)

            ' Opening every market needs both the caller's flag and betfairInterfaceType equal to
            ' 0. With any other value the list is only built, not opened. Because this is And
            ' rather than AndAlso, both operands are always evaluated.
            If openAllMarketsInCurrentTab And betfairInterfaceType = 0 Then quickPickList.openAllQuickPickMarkets(True)

        Catch ex As Exception

            ' The full exception text, including its stack trace, is added after the fixed
            ' message. Nothing is rethrown, so callers cannot tell a failed load from one that
            ' found nothing.
            logDiagnostic(Me, "Error loading the quick pick list:" & ex.ToString, Nothing)

        End Try

    End Sub

End Class
