' Exposes the running application to out-of-process clients as a remoting object that implements
' IRemoteLib. Through it, clients open markets in tabs, read prices and depth, place, query,
' update and cancel bets, and drive each tab's quick pick list. Most public members take the
' MainForm.server lock and then pass a matching delegate to MainForm.Invoke, so the companion
' method runs on the UI thread and its result travels back to the remote caller. Clients register
' delegates in per-event listener lists guarded by listSync. Notifications call a snapshot of a
' list, and background variants return at once and deliver results later through those listeners.
Imports IRemoteLib
Imports Betting_Assistant.PlaceBets
Partial Public Class RemoteLibRemoting

    Inherits MarshalByRefObject
    Implements IRemoteLib.IRemoteLib

    ''' <summary>
    ''' Set by openMarket to the event id it was given, even when the open fails. getAllTradedVolume
    ''' and getMarketDepth declare a local of the same name, which hides this field inside them.
    ''' </summary>
    Dim marketId As Integer
    ''' <summary>
    ''' The five per-tab slot arrays are declared with upper bound 200, so they hold indexes 0 to
    ''' 200. A client writing or reading tab index 201 or above gets an IndexOutOfRangeException
    ''' from the property accessor. Slots are never cleared when a tab is deleted, so a reused index
    ''' still shows the old tab's data.
    ''' </summary>
    Dim horseForm_(200) As String
    Dim prices_(200) As String
    Dim bets_(200) As String
    Dim tpdData_(200) As String
    ''' <summary>
    ''' Written both directly through lastPriceUpdateTime and implicitly by the prices setter. A
    ''' client can therefore tell how fresh a tab's price text is without parsing it.
    ''' </summary>
    Dim lastPriceUpdateTime_(200) As DateTime
    ''' <summary>
    ''' Shared API client used by the bet-placed callback, getCommissionRate1 and cancelBet.
    ''' getBalance, getBet and updateBet construct their own BetfairAPI instance for each call
    ''' instead.
    ''' </summary>
    Dim bf As New BetfairAPI(True)
    ''' <summary>
    ''' Shared exchange client. It serves the price, depth and traded-volume requests and the
    ''' getBets queries, and it owns the streaming objects whose comInterfaceConnected flag follows
    ''' the price listener list. Results of getPrices are read back from its tradedVolumeString and
    ''' marketDepthString properties after the call.
    ''' </summary>
    Dim exchAPI As New exchAPI
    Dim startTimes As Hashtable 'Key is the marketId, value is the start time.
    Dim turnInPlayFlags As Hashtable 'Keep track whether turnInPLay flags by marketId
    Dim startTimesAUS As Hashtable 'Key is the marketId, value is the start time. for the australian exchange
    Dim turnInPlayFlagsAUS As Hashtable 'Keep track whether turnInPLay flags by marketId for the australian exchange
    Dim startTimesLastUpdate As DateTime
    ''' <summary>
    ''' One listener list per notification kind. Every add setter below skips a delegate already
    ''' present and every remove setter ignores one that is absent, so each list holds a delegate at
    ''' most once. All changes happen under listSync.
    ''' </summary>
    Dim pricesUpdatedCallBack_ As New ArrayList
    Dim betPlacedCallBack_ As New ArrayList
    Dim getBetStatusCompleteCallBack_ As New ArrayList
    Dim betsUpdatedCallBack_ As New ArrayList
    Dim getMarketDepthCompleteCallBack_ As New ArrayList
    Dim getAllTradedVolumeCompleteCallBack_ As New ArrayList
    Dim soccerScoresUpdatedCallBack_ As New ArrayList
    ''' <summary>
    ''' Held for a whole notification round in invokeBetsUpdated, invokePricesUpdated and
    ''' getBetStatusThread. Those rounds therefore never run concurrently with one another, and a
    ''' listener that takes long delays the next round of any of the three kinds.
    ''' </summary>
    Dim callBackSync As New Object
    ''' <summary>
    ''' Held only while a listener list is changed or copied, never while a listener runs, so a
    ''' client may add or remove a listener from inside its own callback.
    ''' </summary>
    Dim listSync As New Object
    ''' <summary>
    ''' Stamped with the local time each time refreshMarkets1 starts a market tree refresh.
    ''' </summary>
    Dim lastRefreshMarketsTime As DateTime

    'Keep track of exception raised in the asyn callback functions
    Dim callBackErrorsList As New Hashtable


    ''' <summary>
    ''' Returning Nothing gives this remoting object an infinite lease. The server-side instance is
    ''' therefore not disconnected after the default lease time while clients still hold a proxy to
    ''' it.
    ''' </summary>
    Public Overrides Function InitializeLifetimeService() As Object
        Return Nothing
    End Function

    ''' <summary>
    ''' Removing a price listener also updates the streaming state. When streaming is enabled and
    ''' the last listener goes, the stream is told no remote interface is connected.
    ''' </summary>
    Public WriteOnly Property removePricesUpdatedCallBack As pricesUpdatedDeleg Implements IRemoteLib.IRemoteLib.removePricesUpdatedCallBack
        Set(ByVal value As pricesUpdatedDeleg)
            SyncLock listSync
            If pricesUpdatedCallBack_.Contains(value) Then
                pricesUpdatedCallBack_.Remove(value)
                ' Only the removal that empties the list clears the flag. With two price listeners
                ' registered, removing one leaves the stream marked as connected.
                If My.Settings.streamPrices And pricesUpdatedCallBack_.Count = 0 Then
                    Select Case 1
                        Case 1
                            exchAPI.bfStream.comInterfaceConnected = False
                        Case 2
                            exchAPI.bqStream.comInterfaceConnected = False
                    End Select
                End If
            End If
            End SyncLock
        End Set
    End Property
    ''' <summary>
    ''' Registering a new price listener marks the stream as connected whenever streaming is
    ''' enabled. A repeated registration of the same delegate changes nothing because of the
    ''' Contains check.
    ''' </summary>
    Public WriteOnly Property pricesUpdatedCallBack As pricesUpdatedDeleg Implements IRemoteLib.IRemoteLib.pricesUpdatedCallBack
        Set(ByVal value As pricesUpdatedDeleg)
            SyncLock listSync
            ' ArrayList.Contains uses Delegate.Equals, which compares target and method. Two
            ' delegates bound to the same method on the same proxy therefore count as one
            ' listener.
            If Not pricesUpdatedCallBack_.Contains(value) Then
                pricesUpdatedCallBack_.Add(value)
                If My.Settings.streamPrices Then
                    Select Case 1
                        Case 1
                            exchAPI.bfStream.comInterfaceConnected = True
                        Case 2
                            exchAPI.bqStream.comInterfaceConnected = True
                    End Select
                End If
            End If
            End SyncLock
        End Set
    End Property

    ''' <summary>
    ''' Remaining add and remove pairs follow the same shape as the price pair under listSync, but
    ''' they touch no streaming state.
    ''' </summary>
    Public WriteOnly Property removeBetPlacedCallBack As betPlacedDeleg Implements IRemoteLib.IRemoteLib.removeBetPlacedCallBack
        Set(ByVal value As betPlacedDeleg)
            SyncLock listSync
                If betPlacedCallBack_.Contains(value) Then betPlacedCallBack_.Remove(value)
            End SyncLock
        End Set
    End Property
    ''' <summary>
    ''' Listeners here are reached by multiBackLaySelectionCallBack. It starts one thread per
    ''' listener per bet result instead of calling the delegates itself.
    ''' </summary>
    Public WriteOnly Property betPlacedCallBack As betPlacedDeleg Implements IRemoteLib.IRemoteLib.betPlacedCallBack
        Set(ByVal value As betPlacedDeleg)
            SyncLock listSync
                If Not betPlacedCallBack_.Contains(value) Then betPlacedCallBack_.Add(value)
            End SyncLock
        End Set
    End Property

    ''' <summary>
    ''' Listeners of this kind receive the tilde-joined bet status text built by getBetStatusThread.
    ''' </summary>
    Public WriteOnly Property removeGetBetStatusCompleteCallBack As getBetStatusCompleteDeleg Implements IRemoteLib.IRemoteLib.removeGetBetStatusCompleteCallBack
        Set(ByVal value As getBetStatusCompleteDeleg)
            SyncLock listSync
                If getBetStatusCompleteCallBack_.Contains(value) Then getBetStatusCompleteCallBack_.Remove(value)
            End SyncLock
        End Set
    End Property
    ''' <summary>
    ''' Added listeners stay registered until the matching remove setter is called with an equal
    ''' delegate.
    ''' </summary>
    Public WriteOnly Property getBetStatusCompleteCallBack As getBetStatusCompleteDeleg Implements IRemoteLib.IRemoteLib.getBetStatusCompleteCallBack
        Set(ByVal value As getBetStatusCompleteDeleg)
            SyncLock listSync
                If Not getBetStatusCompleteCallBack_.Contains(value) Then getBetStatusCompleteCallBack_.Add(value)
            End SyncLock
        End Set
    End Property

    ''' <summary>
    ''' Listeners of this kind are called by invokeBetsUpdated with the bets text, tab index, market
    ''' id, market name and port.
    ''' </summary>
    Public WriteOnly Property removeBetsUpdatedCallBack As betsUpdatedDeleg Implements IRemoteLib.IRemoteLib.removeBetsUpdatedCallBack
        Set(ByVal value As betsUpdatedDeleg)
            SyncLock listSync
                If betsUpdatedCallBack_.Contains(value) Then betsUpdatedCallBack_.Remove(value)
            End SyncLock
        End Set
    End Property
    ''' <summary>
    ''' Duplicate registrations of an equal delegate are ignored, so a client that registers twice
    ''' is still called once per update.
    ''' </summary>
    Public WriteOnly Property betsUpdatedCallBack As betsUpdatedDeleg Implements IRemoteLib.IRemoteLib.betsUpdatedCallBack
        Set(ByVal value As betsUpdatedDeleg)
            SyncLock listSync
                If Not betsUpdatedCallBack_.Contains(value) Then betsUpdatedCallBack_.Add(value)
            End SyncLock
        End Set
    End Property

    ''' <summary>
    ''' Listener list for market depth results. getMarketDepth's background path hands its work to
    ''' getMarketDepthThread.
    ''' </summary>
    Public WriteOnly Property removeGetMarketDepthCompleteCallBack As getMarketDepthCompleteDeleg Implements IRemoteLib.IRemoteLib.removeGetMarketDepthCompleteCallBack
        Set(ByVal value As getMarketDepthCompleteDeleg)
            SyncLock listSync
                If getMarketDepthCompleteCallBack_.Contains(value) Then getMarketDepthCompleteCallBack_.Remove(value)
            End SyncLock
        End Set
    End Property
    Public WriteOnly Property getMarketDepthCompleteCallBack As getMarketDepthCompleteDeleg Implements IRemoteLib.IRemoteLib.getMarketDepthCompleteCallBack
        Set(ByVal value As getMarketDepthCompleteDeleg)
            SyncLock listSync
                If Not getMarketDepthCompleteCallBack_.Contains(value) Then getMarketDepthCompleteCallBack_.Add(value)
            End SyncLock
        End Set
    End Property

    ''' <summary>
    ''' Listener list for traded volume results. getAllTradedVolume's background path hands its work
    ''' to getAllTradedVolumeThread.
    ''' </summary>
    Public WriteOnly Property removeGetAllTradedVolumeCompleteCallBack As getAllTradedVolumeCompleteDeleg Implements IRemoteLib.IRemoteLib.removeGetAllTradedVolumeCompleteCallBack
        Set(ByVal value As getAllTradedVolumeCompleteDeleg)
            SyncLock listSync
                If getAllTradedVolumeCompleteCallBack_.Contains(value) Then getAllTradedVolumeCompleteCallBack_.Remove(value)
            End SyncLock
        End Set
    End Property
    Public WriteOnly Property getAllTradedVolumeCompleteCallBack As getAllTradedVolumeCompleteDeleg Implements IRemoteLib.IRemoteLib.getAllTradedVolumeCompleteCallBack
        Set(ByVal value As getAllTradedVolumeCompleteDeleg)
            SyncLock listSync
                If Not getAllTradedVolumeCompleteCallBack_.Contains(value) Then getAllTradedVolumeCompleteCallBack_.Add(value)
            End SyncLock
        End Set
    End Property

    ''' <summary>
    ''' Listeners of this kind are called by invokeSoccerScoresUpdated with market id, score,
    ''' scorer, period and time.
    ''' </summary>
    Public WriteOnly Property removeSoccerScoresUpdatedCallBack As soccerScoresUpdatedDeleg Implements IRemoteLib.IRemoteLib.removeSoccerScoresUpdatedCallBack
        Set(ByVal value As soccerScoresUpdatedDeleg)
            SyncLock listSync
                If soccerScoresUpdatedCallBack_.Contains(value) Then soccerScoresUpdatedCallBack_.Remove(value)
            End SyncLock
        End Set
    End Property
    Public WriteOnly Property soccerScoresUpdatedCallBack As soccerScoresUpdatedDeleg Implements IRemoteLib.IRemoteLib.soccerScoresUpdatedCallBack
        Set(ByVal value As soccerScoresUpdatedDeleg)
            SyncLock listSync
                If Not soccerScoresUpdatedCallBack_.Contains(value) Then soccerScoresUpdatedCallBack_.Add(value)
            End SyncLock
        End Set
    End Property

    ''' <summary>
    ''' Returns the application-wide programVersion value, the same for every client.
    ''' </summary>
    Public ReadOnly Property baVersion As String Implements IRemoteLib.IRemoteLib.baVersion
        Get
            Return programVersion
        End Get
    End Property

    ''' <summary>
    ''' Returns the module-level userName of the logged-in session, whatever ip value the caller
    ''' passes.
    ''' </summary>
    Public Function getUserName(ip As String) As String Implements IRemoteLib.IRemoteLib.getUserName
        Return userName
    End Function

    Public ReadOnly Property userCurrency As String Implements IRemoteLib.IRemoteLib.userCurrency
        Get
            ' Currency of the current session. getExchangeRate also converts with this value.
            Return sessionCurrency
        End Get
    End Property

    ''' <summary>
    ''' Reads the sport list from the market tree while holding the server lock. Any exception is
    ''' swallowed and the caller receives Nothing instead of an array.
    ''' </summary>
    Public Function getSports(ip As String) As String() Implements IRemoteLib.IRemoteLib.getSports
        Dim ret() As String = Nothing
        Try
            SyncLock MainForm.server
                ret = MainForm.selectMarketTreeFrm.selectMarketTree.getSports
            End SyncLock
        Catch ex As Exception
        End Try
        Return ret
    End Function

    ''' <summary>
    ''' Same pattern as getSports: the event id is handed to the market tree unchanged, and a
    ''' failure yields Nothing.
    ''' </summary>
    Public Function getEvents(eventId As Double, ip As String) As String() Implements IRemoteLib.IRemoteLib.getEvents
        Dim ret() As String = Nothing
        Try
            SyncLock MainForm.server
                ret = MainForm.selectMarketTreeFrm.selectMarketTree.getEvents(eventId)
            End SyncLock
        Catch ex As Exception
        End Try
        Return ret
    End Function

    ''' <summary>
    ''' Traded volume comes in two modes. With waitForResult the prices are fetched on this remote
    ''' thread and the text that getPrices leaves on exchAPI is returned. Without it, a background
    ''' thread does the work and an empty string returns at once.
    ''' </summary>
    Public Function getAllTradedVolume(ip As String, tabIndex As Integer, waitForResult As Boolean) As String Implements IRemoteLib.IRemoteLib.getAllTradedVolume
        Try
            Dim result As String = "", marketId As Integer, ret As String

            ' getMarketId marshals to the UI thread and returns 0 when the tab lookup throws. The
            ' request then goes out for market 0.
            marketId = getMarketId(tabIndex)


            If waitForResult Then
                ' The fixed arguments 30000 and 3 are passed the same way in getMarketDepth's
                ' polling branch. The returned ret is not used; only exchAPI.tradedVolumeString
                ' is.
                ret = exchAPI.getPrices(marketId, False, False, True, Nothing, 30000, result, 3, waitForResult, isHistoricMarket(tabIndex), Nothing)
                Return exchAPI.tradedVolumeString
            Else
                ' A background thread does not keep the process alive on shutdown. The parameters
                ' travel in one object because ParameterizedThreadStart accepts a single argument.
                Dim th As New System.Threading.Thread(AddressOf getAllTradedVolumeThread)
                Dim thP As New getAllTradedVolumeParams
                thP.marketId = marketId
                thP.tabIndex = tabIndex
                ' isHistoricMarket is evaluated here, on the calling thread through
                ' MainForm.Invoke, before the worker starts. The worker therefore never touches
                ' the tab itself for this flag.
                thP.historicMarket = isHistoricMarket(tabIndex)
                th.IsBackground = True
                th.Start(thP)
                ' Both this background acknowledgement and the exception path below return an
                ' empty string.
                Return ""
            End If
        Catch ex As Exception
            Return ""
        End Try
    End Function

    Public Function getMarketDepth(ip As String, tabIndex As Integer, waitForResult As Boolean) As String Implements IRemoteLib.IRemoteLib.getMarketDepth
        ' With this local fixed at True, My.Settings.streamPrices alone decides whether depth
        ' comes from the stream cache or from a fresh polling request.
        Dim streamPrices As Boolean = True
        Try
            Dim result As String = "", marketId As Integer, ret As String

            marketId = getMarketId(tabIndex)


            If waitForResult Then
                If My.Settings.streamPrices And streamPrices Then
                    ' Streaming branch: the depth text is built from data the stream already
                    ' holds, so no request is sent and the call does not wait on a timeout.
                    Return exchAPI.bfStream.getMarketDepthString(marketId)
                Else
                    ' Polling branch: the argument order differs from getAllTradedVolume so that
                    ' depth rather than traded volume is requested, and the result is read from
                    ' exchAPI.marketDepthString.
                    ret = exchAPI.getPrices(marketId, False, True, False, Nothing, 30000, result, 3, False, isHistoricMarket(tabIndex), Nothing)
                    Return exchAPI.marketDepthString
                End If
            Else
                ' Background depth requests return an empty string at once. The worker thread
                ' receives market id, tab index and the historic flag in a getMarketDepthParams
                ' object.
                Dim th As New System.Threading.Thread(AddressOf getMarketDepthThread)
                Dim thP As New getMarketDepthParams
                thP.marketId = marketId
                thP.tabIndex = tabIndex
                thP.historicMarket = isHistoricMarket(tabIndex)
                th.IsBackground = True
                th.Start(thP)
                Return ""
            End If
        Catch ex As Exception
            Return ""
        End Try
    End Function

    Private Delegate Function addTabPageDeleg() As Integer
    ''' <summary>
    ''' Runs addTabPageMainThread on the UI thread and passes back its count. Unlike most members it
    ''' does not take MainForm.server first; a failure of Invoke itself returns -1.
    ''' </summary>
    Public Function addTabPage() As Integer Implements IRemoteLib.IRemoteLib.addTabPage
        Try
            Dim d As addTabPageDeleg = AddressOf addTabPageMainThread

            Return MainForm.Invoke(d)
        Catch ex As Exception
            Return -1
        End Try
    End Function

    Private Function addTabPageMainThread() As Integer
        Try

            ' A new tab is created only while the market tree control is enabled. The tab count is
            ' returned either way, so a caller sees whether a tab was added by comparing counts,
            ' for example 3 before and 4 after.
            If MainForm.selectMarketTreeFrm.selectMarketTree.Enabled Then MainForm.newTabPage(True)

            Return MainForm.TabControl1.TabCount
        Catch ex As Exception
            Return -1
        End Try
    End Function

    Private Delegate Function deleteTabPageDeleg(ByVal tabIndex As Integer) As Integer
    ''' <summary>
    ''' Marshals the delete to the UI thread. An exception leaves the function without a Return, so
    ''' the caller receives the Integer default 0.
    ''' </summary>
    Public Function deleteTabPage(ByVal tabIndex As Integer) As Integer Implements IRemoteLib.IRemoteLib.deleteTabPage
        Try
            Dim d As deleteTabPageDeleg = AddressOf deleteTabPageMainThread

            Return MainForm.Invoke(d, tabIndex)
        Catch ex As Exception
        End Try
    End Function

    '----------------------------------------------------------------------------------------------------
    'Returns the number of open tab pages.
    '----------------------------------------------------------------------------------------------------
    Public Function deleteTabPageMainThread(ByVal tabIndex As Integer) As Integer
        ' Returns the tab count after the close, or -1 when anything throws, such as an index
        ' outside the open tabs.
        Try
            ' A delete request is ignored while only one tab is open, so at least one tab always
            ' remains and the unchanged count of 1 is returned.
            If MainForm.TabControl1.TabCount > 1 Then
                Dim tP As betfairTabPage
                tP = MainForm.TabControl1.TabPages(tabIndex)
                'Set the current tab to be selected before closing the betfair page, or else the form won't refresh and the screen stays blank!
                If MainForm.TabControl1.SelectedIndex = 0 Then
                    ' With at least two tabs, index 1 always exists, so moving off tab 0 is safe.
                    ' The selection moves whether or not tabIndex is the tab currently selected.
                    MainForm.TabControl1.SelectedIndex = 1
                Else
                    MainForm.TabControl1.SelectedIndex = MainForm.TabControl1.SelectedIndex - 1
                End If
                tP.closeMarket()
            End If
            Return MainForm.TabControl1.TabCount
        Catch ex As Exception
            Return -1
        End Try
    End Function

    ''' <summary>
    ''' Wraps the bare event and exchange ids in a temporary tree node, opens it in the given tab on
    ''' the UI thread, and returns goMarket1's text. A valid open yields the tab's goMarket result,
    ''' otherwise "INVALID MARKET".
    ''' </summary>
    Public Function openMarket(eventId As Integer, exchangeId As Integer, ip As String, tabIndex As Integer) As String Implements IRemoteLib.IRemoteLib.openMarket
        SyncLock MainForm.server
            Dim r As New BetfairEvent
            Dim ete As eventTreeNode
            r.eventId = eventId
            r.exchangeId = exchangeId
            ete = New eventTreeNode(r, "")
            Dim d As goMarketDeleg = AddressOf goMarket1
            ' The two True arguments go to goMarket1 as clearCoupon and autoSelected.
            Dim ret As String = MainForm.Invoke(d, ete, True, True, tabIndex)
            marketId = eventId
            Return ret
        End SyncLock
    End Function

    Private Delegate Function goMarketDeleg(ByVal nde As eventTreeNode, ByVal clearCoupon As Boolean, ByVal autoSelected As Boolean, ByVal tabIndex As Integer) As String
    ''' <summary>
    ''' Validates the tab index first, so a negative or too-large index gives "INVALID MARKET"
    ''' instead of an exception. The caller's node carries only ids, so the full node is looked up
    ''' in the market tree before the tab opens it.
    ''' </summary>
    Public Function goMarket1(ByVal nde As eventTreeNode, ByVal clearCoupon As Boolean, ByVal autoSelected As Boolean, ByVal tabIndex As Integer) As String
        Dim tP As betfairTabPage = Nothing, ete2 As eventTreeNode, ret As String
        If tabIndex >= 0 And tabIndex < MainForm.TabControl1.TabCount Then tP = MainForm.TabControl1.TabPages(tabIndex)
        If Not IsNothing(tP) Then
            ' The event id doubles as the market id here, looked up with the second argument True.
            ' A node absent from the tree, for example before a refresh has listed the market,
            ' ends with "INVALID MARKET".
            ete2 = MainForm.selectMarketTreeFrm.selectMarketTree.getNodeByMarketId(nde.bfEvent.eventId, True)
            'Need to map from the event node provided on the function call to a node in the market tree, as this has all the other information needed.
            If Not IsNothing(ete2) Then
                nde = ete2
            Else
                Return "INVALID MARKET"
            End If
            ret = tP.goMarket(nde, clearCoupon, autoSelected, False, Nothing)
            ' InStr returns the match position, which VB treats as True when non-zero. Any result
            ' containing the not-found marker is reported to remote callers as "INVALID MARKET".
            If InStr(ret, "COM goMarket node not found") Then Return "INVALID MARKET" Else Return ret

        Else
            Return "INVALID MARKET"
        End If
    End Function

    ''' <summary>
    ''' Odds and stake are turned into two-decimal strings before marshalling, e.g. 2.456 becomes
    ''' "2.46". Format uses the current culture, so the decimal separator follows the machine's
    ''' regional settings.
    ''' </summary>
    Public Function layField(odds As Double, stake As Double, ip As String, tabIndex As Integer) As String() Implements IRemoteLib.IRemoteLib.layField
        SyncLock MainForm.server
            Dim d As layFieldDeleg = AddressOf layField1

            Return MainForm.Invoke(d, Format(odds, "0.00"), Format(stake, "0.00"), tabIndex)
        End SyncLock
    End Function

    Private Delegate Function layFieldDeleg(ByVal odds As String, ByVal stake As String, ByVal tabIndex As Integer) As String()
    'Return the bet ref(s) of any bets that have been placed as a result of this call.
    Public Function layField1(ByVal odds As String, ByVal stake As String, ByVal tabIndex As Integer) As String()
        ' The returned array holds the BetRef column of every row in the tab's BetsData table, in
        ' row order, not only rows touched by this call. The layField result text in betDesc is
        ' not passed back.
        Try
            Dim betDesc As String, tP As betfairTabPage = Nothing, ret() As String, count As Integer

            ' TabPages throws for an index outside the open tabs. That case reaches the Catch,
            ' which returns the exception text as the single element rather than "INVALID MARKET".
            tP = MainForm.TabControl1.TabPages(tabIndex)
            If Not IsNothing(tP) Then
                betDesc = tP.layField(odds, stake, False, 3, 0, -2D, False)
                ' ReDim to Rows.Count - 1 sizes the array exactly. With zero rows this is ReDim
                ' ret(-1), which gives an empty array, and the loop below does not run.
                ReDim ret(tP.BetsData.Rows.Count - 1)
                For count = 0 To tP.BetsData.Rows.Count - 1
                    ret(count) = tP.BetsData.Rows(count).Item("BetRef").ToString
                Next
                Return ret
            Else
                Dim a(0) As String
                a(0) = "INVALID MARKET"
                Return a
            End If
        Catch ex As Exception
            Dim a(0) As String
            ' Errors come back in-band: a one-element array whose only entry is the full exception
            ' text, so a client has to tell it apart from a bet ref by its content.
            a(0) = ex.ToString
            Return a
        End Try
    End Function
    ''' <summary>
    ''' Same marshalling as layField. backField1 has the same signature as layField1, so the
    ''' layFieldDeleg type is reused.
    ''' </summary>
    Public Function backField(odds As Double, stake As Double, ip As String, tabIndex As Integer) As String() Implements IRemoteLib.IRemoteLib.backField
        SyncLock MainForm.server
            Dim d As layFieldDeleg = AddressOf backField1

            Return MainForm.Invoke(d, Format(odds, "0.00"), Format(stake, "0.00"), tabIndex)
        End SyncLock
    End Function

    'Return the bet ref(s) of any bets that have been placed as a result of this call.
    Public Function backField1(ByVal odds As String, ByVal stake As String, ByVal tabIndex As Integer) As String()
        ' Mirrors layField1, including returning every BetRef in the tab's BetsData and the
        ' exception text on failure.
        Try
            Dim betDesc As String, tP As betfairTabPage = Nothing, ret() As String, count As Integer

            tP = MainForm.TabControl1.TabPages(tabIndex)
            If Not IsNothing(tP) Then
                ' The first two False arguments and the final True are passed as fixed values;
                ' odds and stake arrive already formatted as strings.
                tP.backField(False, False, odds, stake, True)
                ReDim ret(tP.BetsData.Rows.Count - 1)
                For count = 0 To tP.BetsData.Rows.Count - 1
                    ret(count) = tP.BetsData.Rows(count).Item("BetRef").ToString
                Next
                Return ret
            Else
                Dim a(0) As String
                a(0) = "INVALID MARKET"
                Return a
            End If
        Catch ex As Exception
            Dim a(0) As String
            a(0) = ex.ToString
            Return a
        End Try
    End Function
    Private Delegate Function backLaySelectionDeleg(ByVal desc As String, ByVal id() As String, ByVal subMarket() As String, ByVal bidType() As String, ByVal odds() As String, ByVal Stake() As String, fillKillDelay As Decimal, ByVal closeTrade As Boolean, ByVal silent As Boolean, ByVal tickTrade As Boolean, ByVal ignoreMaxLiability As Boolean, ByVal tabIndex As Integer, waitForResult As Boolean, token() As String, ByVal keepBetType As Byte()) As String()
    ''' <summary>
    ''' Runs on the remote caller's thread, not through MainForm.Invoke. It builds the parallel
    ''' arrays multiBet expects and either fires an asynchronous multiBet, whose results arrive in
    ''' multiBackLaySelectionCallBack, or runs it synchronously and turns each per-bet result into a
    ''' string.
    ''' </summary>
    Private Function backLaySelection(ByVal desc As String, ByVal id() As String, ByVal subMarket() As String, ByVal bidType() As String, ByVal odds() As String, ByVal Stake() As String, ByVal fillKillDelay As Decimal, ByVal closeTrade As Boolean, ByVal silent As Boolean, ByVal tickTrade As Boolean, ByVal ignoreMaxLiability As Boolean, ByVal tabIndex As Integer, waitForResult As Boolean, token() As String, ByVal keepBetType As Byte()) As String()
        ' The per-bet arrays follow the caller's layout: slot 0 is unused and the bets sit at 1 to
        ' id.Length - 1. renamedArray and the returned refs differ, with one slot per bet starting
        ' at 0, as multiBet's results. With three bets id.Length is 4, so renamedArray and ret have
        ' three entries (0 to 2) and the other arrays have four.
        Dim tP As betfairTabPage = Nothing, ret(id.Length - 2) As String, fAsync As Boolean, renamedArray(id.Length - 2) As String, subArray(id.Length - 1) As String, prArray(id.Length - 1) As String, fillKillDelayArray(id.Length - 1) As Decimal, cancelIfNotFullyFilled(id.Length - 1) As Boolean, idx As Integer

        ' fAsync is the inverse of waitForResult and picks which of the two multiBet calls below
        ' is made.
        If waitForResult Then
            fAsync = False
        Else
            fAsync = True
        End If

        ' The loop below reads tP.currentMarketId, so the tab must exist before it runs. A bad
        ' index throws from TabPages here, before the IsNothing check.
        tP = MainForm.TabControl1.TabPages(tabIndex)

        ' Every bet gets the same description, the tab's current market as its market, an empty
        ' entry in prArray and the same fill-or-kill delay, and is marked to be cancelled if not
        ' fully filled. A bet in slot idx writes name slot idx - 1.
        For idx = 1 To id.Length - 1
            renamedArray(idx - 1) = desc
            subArray(idx) = tP.currentMarketId
            prArray(idx) = ""
            fillKillDelayArray(idx) = fillKillDelay
            cancelIfNotFullyFilled(idx) = True
        Next

        If Not IsNothing(tP) Then
            If fAsync Then
                ' Asynchronous call: the callback address is passed and the method does not wait.
                ' The array returned to the client then has one Nothing entry per bet, and the
                ' refs reach betPlaced listeners later.
                tP.multiBet(renamedArray, subArray, subMarket, id, prArray, bidType, odds, Stake, Nothing, keepBetType, Nothing, Nothing, Nothing, fillKillDelayArray, Nothing, cancelIfNotFullyFilled, "", False, Nothing, token, True, False, AddressOf multiBackLaySelectionCallBack, True, False, False, False, False, False, False, False, Nothing)
            Else
                ' Synchronous call: no callback is given and the results are read straight from
                ' the returned MultiBetResults.
                Dim multiBetRet As MultiBetResults = tP.multiBet(renamedArray, subArray, subMarket, id, prArray, bidType, odds, Stake, Nothing, keepBetType, Nothing, Nothing, Nothing, fillKillDelayArray, Nothing, cancelIfNotFullyFilled, "", False, Nothing, token, False, False, Nothing, True, False, False, False, False, False, False, False, Nothing)
                If Not IsNothing(multiBetRet) Then
                    For idx = 0 To multiBetRet.bets.Length - 1
                        ' A Nothing entry in updateBets means the bet was placed fresh. Otherwise
                        ' the placement became an update of an existing bet, and the id and code
                        ' come from the update result.
                        If IsNothing(multiBetRet.updateBets(idx)) Then
                            ' A non-zero bet id is reported as text, e.g. "123456". When the id is
                            ' 0 the result code's enum name is returned instead, so a client tells
                            ' success from failure by whether the entry is numeric.
                            If multiBetRet.bets(idx).betId <> 0 Then
                                ret(idx) = multiBetRet.bets(idx).betId.ToString
                            Else
                                ret(idx) = multiBetRet.bets(idx).resultCode.ToString
                            End If
                        Else
                            ' The numeric newBetId is converted to Boolean, so any non-zero id
                            ' counts as True and is reported; 0 falls through to the result code.
                            If multiBetRet.updateBets(idx).newBetId Then
                                ret(idx) = multiBetRet.updateBets(idx).newBetId.ToString
                            Else
                                ret(idx) = multiBetRet.updateBets(idx).resultCode.ToString
                            End If
                        End If
                    Next
                End If
            End If
        Else
            ' Only reached when the tab object is Nothing. Every slot then gets "INVALID MARKET",
            ' e.g. three entries for three bets.
            For idx = 0 To ret.Length - 1
                ret(idx) = "INVALID MARKET"
            Next idx
        End If

        Return ret
    End Function
    Private Sub multiBackLaySelectionCallBackTest(ByVal results As MultiBetResults)
        Try
            For count = 1 To 10
                Dim th As New Threading.Thread(AddressOf multiBackLaySelectionCallBack)
                th.IsBackground = True
                th.Start(results)
            Next
        Catch ex As Exception
            logDiagnostic(Nothing, ex.ToString, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Carries one bet's outcome and the index of the listener to notify into
    ''' betPlacedCallBackThread. As a structure it is boxed when passed to Thread.Start, so each
    ''' thread gets its own copy, unaffected by the loop reusing the variable.
    ''' </summary>
    Private Structure betCallBackStruc
        Dim callBackIndex As Integer, betId As Long, selecId As Integer, avgPriceMatched As Double, sizeMatched As Double, resultCode As String, token As String, tabIndex As Integer
    End Structure

    ''' <summary>
    ''' Fans results out by listener index and bet. For each registered betPlaced listener and each
    ''' bet a separate background thread is started, so 2 listeners and 3 bets start 6 threads, with
    ''' no order among them. The list is read directly rather than through the listeners snapshot.
    ''' </summary>
    Private Sub multiBackLaySelectionCallBack(ByVal results As MultiBetResults)
        Try
            Dim count1 As Integer, count2 As Integer

            For count1 = 0 To betPlacedCallBack_.Count - 1
                Try
                    For count2 = 0 To results.bets.Length - 1
                        ' Freshly placed bet: ids, average matched price, matched size and result
                        ' code all come from the placement result.
                        If IsNothing(results.updateBets(count2)) Then
                            logDiagnostic(Nothing, "RemoteLib invoking betPlaceCallBack" & count1 & ", Bet ref:" & results.bets(count2).betId & ", tab index:" & results.tabIndex & ", callback count:" & betPlacedCallBack_.Count, Nothing)
                            Dim callBackStruc As betCallBackStruc
                            callBackStruc.callBackIndex = count1
                            callBackStruc.betId = results.bets(count2).betId
                            callBackStruc.selecId = results.selecId(count2)
                            callBackStruc.avgPriceMatched = results.bets(count2).averagePriceMatched
                            callBackStruc.sizeMatched = results.bets(count2).sizeMatched
                            callBackStruc.resultCode = results.bets(count2).resultCode.ToString
                            callBackStruc.token = results.key(count2)
                            callBackStruc.tabIndex = results.tabIndex
                            Dim th As New Threading.Thread(AddressOf betPlacedCallBackThread)
                            th.IsBackground = True
                            th.Start(callBackStruc)
                        Else
                            ' Updated bet: the update result has no matched figures, so the new
                            ' bet is fetched from the exchange on the tab's exchange to fill
                            ' average price and matched size.
                            Dim gbr As GetBetResp, tP As betfairTabPage
                            tP = MainForm.TabControl1.TabPages(results.tabIndex)
                            Try
                                ' A failed lookup is not fatal. gbr becomes Nothing and the
                                ' fallback branch below still notifies the listener.
                                gbr = bf.getBet(results.updateBets(count2).newBetId, tP.ausMarket, False, 30000, True)
                            Catch ex As Exception
                                gbr = Nothing
                            End Try
                            If Not IsNothing(gbr) Then
                                Dim callBackStruc As betCallBackStruc
                                callBackStruc.callBackIndex = count1
                                callBackStruc.betId = results.updateBets(count2).newBetId
                                callBackStruc.selecId = results.selecId(count2)
                                callBackStruc.avgPriceMatched = gbr.bet.avgPrice
                                callBackStruc.sizeMatched = gbr.bet.matchedSize
                                callBackStruc.resultCode = results.updateBets(count2).resultCode.ToString
                                callBackStruc.token = results.key(count2)
                                callBackStruc.tabIndex = results.tabIndex
                                Dim th As New Threading.Thread(AddressOf betPlacedCallBackThread)
                                th.IsBackground = True
                                th.Start(callBackStruc)
                            Else
                                ' Fallback when the fetch failed: avgPriceMatched and sizeMatched
                                ' are not set, so the listener receives the structure defaults of
                                ' 0 for both.
                                Dim callBackStruc As betCallBackStruc
                                callBackStruc.callBackIndex = count1
                                callBackStruc.betId = results.updateBets(count2).newBetId
                                callBackStruc.selecId = results.selecId(count2)
                                callBackStruc.resultCode = results.updateBets(count2).resultCode.ToString
                                callBackStruc.token = results.key(count2)
                                callBackStruc.tabIndex = results.tabIndex
                                Dim th As New Threading.Thread(AddressOf betPlacedCallBackThread)
                                th.IsBackground = True
                                th.Start(callBackStruc)
                            End If

                        End If
                    Next
                Catch ex As Exception
                    ' The Try sits around each listener's inner loop. An exception while preparing
                    ' one listener's threads skips that listener's remaining bets but not later
                    ' listeners.
                    logDiagnostic(Nothing, ex.ToString, Nothing)
                End Try
            Next
        Catch ex As Exception
            logDiagnostic(Nothing, ex.ToString, Nothing)
        End Try
    End Sub

#Region "BetfairPriceServerRemovedCode"

    '---------------------------------------------------------------------------------------
    'Test if the server is running
    '---------------------------------------------------------------------------------------
    Public Function ping() As Boolean Implements IRemoteLib.IRemoteLib.ping
        ' Any successful return proves the remoting channel and this object are reachable; a dead
        ' server makes the remote call throw instead.
        Return True
    End Function


    '---------------------------------------------------------------------------------------
    'Place back/lay bets.
    '---------------------------------------------------------------------------------------
    Public Function placeBets(ByVal selecId() As Integer, ByVal betType() As String, ByVal odds() As Double, ByVal stake() As Double, ip As String, ByVal tabIndex As Integer, ByVal waitForResult As Boolean, ByVal token() As String, ByVal fillKillDelay As Double, keepBetType() As Byte) As String() Implements IRemoteLib.IRemoteLib.placeBets

        ' Fifteen slots, 0 to 14, one per backLaySelection parameter in declaration order. They
        ' are passed positionally, and each value is converted back to the declared parameter type
        ' at the call.
        Dim params(14) As Object

        ' An index at or past the tab count returns a one-element array holding an empty string.
        ' For example, with 3 tabs, tabIndex 3 gives 3 < 4 and returns at once.
        If MainForm.TabControl1.TabCount < tabIndex + 1 Then
            Return {""}
        Else
            With CType(MainForm.TabControl1.TabPages(tabIndex), betfairTabPage)
                ' Each array is sized one larger than the input because backLaySelection expects
                ' bets at slots 1 to n and slot 0 unused. Three selections give arrays of length
                ' 4.
                Dim id(selecId.Length), subMarket(selecId.Length), bType(selecId.Length), renamedArray(selecId.Length), pr(selecId.Length) As String, kBt(selecId.Length) As Byte, count As Integer
                For count = 1 To selecId.Length
                    ' selecId values are row positions in the tab's BetsData table, not exchange
                    ' selection ids. An entry of 2 places on whatever runner sits in row 2, and
                    ' its real SelectionId and SubMarket are read from that row.
                    id(count) = .BetsData.Rows(selecId(count - 1)).Item("SelectionId").ToString
                    subMarket(count) = .BetsData.Rows(selecId(count - 1)).Item("SubMarket").ToString
                    bType(count) = betType(count - 1)
                    ' renamedArray carries the odds strings here and is passed in
                    ' backLaySelection's odds position, while pr carries the stakes.
                    renamedArray(count) = Format(odds(count - 1), "0.00")
                    pr(count) = Format(stake(count - 1), "0.00")
                    ' keepBetType is optional. When it is Nothing, kBt is filled with nothing and
                    ' Nothing is passed on instead of the zeroed array.
                    If Not IsNothing(keepBetType) Then
                        kBt(count) = keepBetType(count - 1)
                    End If
                Next

                params(0) = "COM server"                                        'desc
                params(1) = id                                                  'id
                params(2) = subMarket                                           'subMarket
                params(3) = bType                                               'bidType
                params(4) = renamedArray                                        'odds
                params(5) = pr                                                  'Stake
                ' The delay arrives as Double over the interface and is converted to Decimal
                ' because backLaySelection declares it that way.
                params(6) = CDec(fillKillDelay)                                  'Do KAK
                params(7) = False                                                'closeTrade
                params(8) = True                                                 'silent
                params(9) = False                                                'tickTrade
                params(10) = True                                                'ignoreMaxLiability
                params(11) = tabIndex                                         'tabIndex
                params(12) = waitForResult                              'waitForResult
                params(13) = token                                              'token
                If Not IsNothing(keepBetType) Then
                    params(14) = kBt
                Else
                    params(14) = Nothing
                End If
                Return backLaySelection(params(0), params(1), params(2), params(3), params(4), params(5), params(6), params(7), params(8), params(9), params(10), params(11), params(12), params(13), params(14))
            End With
        End If
    End Function

    ''' <summary>
    ''' Pushes a bets change to every registered listener. A listener that throws is logged once per
    ''' failure episode through the callback error helpers and does not stop the remaining
    ''' listeners; exceptions outside the loop are swallowed.
    ''' </summary>
    Public Sub invokeBetsUpdated(bets() As String, tabIndex As Integer, marketId As Integer, marketName As String, port As String) Implements IRemoteLib.IRemoteLib.invokeBetsUpdated
        Try
            SyncLock callBackSync
                If Not IsNothing(betsUpdatedCallBack_) Then
                    For Each listener In listeners(betsUpdatedCallBack_)
                        Try
                            listener.Invoke(bets, tabIndex, marketId, marketName, port)
                            ' Called after each successful call, but it logs only when this
                            ' callback type was previously flagged as failing.
                            removeCallBackError("betsUpdated")
                        Catch ex As Exception
                            logCallBackError("betsUpdated", ex.ToString())
                        End Try
                    Next
                End If
            End SyncLock
        Catch ex As Exception
        End Try
    End Sub

    '---------------------------------------------------------------------------------------
    'Same pattern of code as invokeBetsUpdated
    '---------------------------------------------------------------------------------------
    Public Sub invokePricesUpdated(tabIndex As Integer) Implements IRemoteLib.IRemoteLib.invokePricesUpdated
        ' Calls each price listener with only the tab index, leaving clients to read the price
        ' text from the prices property. It shares callBackSync with invokeBetsUpdated.
        Try
            SyncLock callBackSync
                If Not IsNothing(pricesUpdatedCallBack_) Then
                    For Each listener In listeners(pricesUpdatedCallBack_)
                        Try
                            listener.Invoke(tabIndex)
                            removeCallBackError("pricesUpdated")
                        Catch ex As Exception
                            logCallBackError("pricesUpdated", ex.ToString())
                        End Try
                    Next
                End If
            End SyncLock
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' The listeners registered when a notification starts, copied so that the list may change
    ''' while they run.
    ''' </summary>
    Private Function listeners(list As ArrayList) As Object()
        ' Copies the list under listSync so registrations and removals, even from inside a
        ' listener, never change the array being iterated. A listener removed during a round is
        ' still called in that round.
        SyncLock listSync
            Return list.ToArray
        End SyncLock
    End Function

    ''' <summary>
    ''' Unlike the other notifiers this one runs without callBackSync. Each listener exception is
    ''' written to the diagnostic log every time rather than once per failure episode.
    ''' </summary>
    Public Sub invokeSoccerScoresUpdated(marketId As Integer, score As String, scorer As String, scorePeriod As Integer, scoreTime As Integer) Implements IRemoteLib.IRemoteLib.invokeSoccerScoresUpdated
        Try
            If Not IsNothing(soccerScoresUpdatedCallBack_) Then
                For Each listener In listeners(soccerScoresUpdatedCallBack_)
                    Try
                        listener.Invoke(marketId, score, scorer, scorePeriod, scoreTime)
                    Catch ex As Exception
                        logDiagnostic(Nothing, ex.ToString, Nothing)
                    End Try
                Next
            End If
        Catch ex As Exception
            logDiagnostic(Nothing, ex.ToString, Nothing)
        End Try
    End Sub

    Private Delegate Function getHorseFormDeleg(ByVal horse As String) As String
    Private Delegate Function getSaddleClothDeleg(ByVal horse As String) As Integer

    ''' <summary>
    ''' Plain per-tab storage for clients to exchange data with the application, with no marshalling
    ''' or locking around the array access.
    ''' </summary>
    Public Property horseForm(ByVal tabIndex As Integer) As String Implements IRemoteLib.IRemoteLib.horseForm
        Get
            Return horseForm_(tabIndex)
        End Get
        Set(ByVal value As String)
            horseForm_(tabIndex) = value
        End Set
    End Property

    Public Property prices(ByVal tabIndex As Integer) As String Implements IRemoteLib.IRemoteLib.prices
        Get
            Return prices_(tabIndex)
        End Get
        Set(ByVal value As String)
            ' Setting prices also stamps lastPriceUpdateTime with the local time. A later direct
            ' write to lastPriceUpdateTime can still overwrite that stamp.
            prices_(tabIndex) = value
            lastPriceUpdateTime_(tabIndex) = Now
        End Set
    End Property

    ''' <summary>
    ''' Per-tab text slot with the same index range of 0 to 200.
    ''' </summary>
    Public Property tpdData(ByVal tabIndex As Integer) As String Implements IRemoteLib.IRemoteLib.tpdData
        Get
            Return tpdData_(tabIndex)
        End Get
        Set(ByVal value As String)
            tpdData_(tabIndex) = value
        End Set
    End Property

    ''' <summary>
    ''' Per-tab bets text slot with the same index range of 0 to 200.
    ''' </summary>
    Public Property bets(ByVal tabIndex As Integer) As String Implements IRemoteLib.IRemoteLib.bets
        Get
            Return bets_(tabIndex)
        End Get
        Set(ByVal value As String)
            bets_(tabIndex) = value
        End Set
    End Property

    ''' <summary>
    ''' Read and write access to the stamp that the prices setter maintains.
    ''' </summary>
    Public Property lastPriceUpdateTime(ByVal tabIndex As Integer) As DateTime Implements IRemoteLib.IRemoteLib.lastPriceUpdateTime
        Get
            Return lastPriceUpdateTime_(tabIndex)
        End Get
        Set(ByVal value As DateTime)
            lastPriceUpdateTime_(tabIndex) = value
        End Set
    End Property


#End Region


    '---------------------------------------------------------------------------------------
    'Functions to support Betting Assistant interface
    '---------------------------------------------------------------------------------------
#Region "BettingAssistantInterface"

    ''' <summary>
    ''' Checkbox changes must happen on the UI thread, so the work is marshalled through
    ''' MainForm.Invoke while holding the server lock.
    ''' </summary>
    Public Sub setKeepBetType(keepBetType As Integer, ip As String, tabIndex As Integer) Implements IRemoteLib.IRemoteLib.setKeepBetType
        'Push this function call to the main thread otherwise a run time exception is thrown!
        SyncLock MainForm.server
            Dim d As setKeepBetTypeDeleg = AddressOf setKeepBetType1

            MainForm.Invoke(d, keepBetType, tabIndex)
        End SyncLock
    End Sub

    Private Delegate Sub setKeepBetTypeDeleg(ByVal keepBetType As Integer, ByVal tabIndex As Integer)
    Public Sub setKeepBetType1(ByVal keepBetType As Integer, ByVal tabIndex As Integer)
        Dim betTab As betfairTabPage = Nothing

        'The keepBetType parameter is poorly named - a value of>=100 is a switch to advanced mode ie if In-Play is not accepted, then immediately withdraw bet.
        If False And keepBetType >= 100 Then
            My.Settings.withdrawRepriceOption = keepBetType / 100
            Exit Sub
        End If

        ' An out-of-range tab index throws here into the remote caller, since this method has no
        ' Try.
        betTab = MainForm.TabControl1.TabPages(tabIndex)
        If Not IsNothing(betTab) Then

            ' Values 0 to 4 select at most one of the four in-play options; 0 clears all four. Any
            ' other value leaves the checkboxes as they were. getKeepBetType1 maps them back to
            ' the same numbers.
            Select Case keepBetType
                Case 0
                    'If the Best Price betting option is used for the tab, then looks as though this will be cancelled at turn in-play
                    betTab.keepInPlayCheckbox.Checked = False
                    betTab.spInPlayCheckBox.Checked = False
                    betTab.keepTickOffsetInPlayCB.Checked = False
                    betTab.keepTickOffsetSPCB.Checked = False

                Case 1
                    betTab.keepInPlayCheckbox.Checked = True
                    betTab.spInPlayCheckBox.Checked = False
                    betTab.keepTickOffsetInPlayCB.Checked = False
                    betTab.keepTickOffsetSPCB.Checked = False

                Case 2
                    betTab.keepInPlayCheckbox.Checked = False
                    betTab.spInPlayCheckBox.Checked = True
                    betTab.keepTickOffsetInPlayCB.Checked = False
                    betTab.keepTickOffsetSPCB.Checked = False

                Case 3
                    betTab.keepInPlayCheckbox.Checked = False
                    betTab.spInPlayCheckBox.Checked = False
                    betTab.keepTickOffsetInPlayCB.Checked = True
                    betTab.keepTickOffsetSPCB.Checked = False

                Case 4
                    betTab.keepInPlayCheckbox.Checked = False
                    betTab.spInPlayCheckBox.Checked = False
                    betTab.keepTickOffsetInPlayCB.Checked = False
                    betTab.keepTickOffsetSPCB.Checked = True
            End Select


        End If
    End Sub

    Public Function getKeepBetType(tabIndex As Integer) As Integer Implements IRemoteLib.IRemoteLib.getKeepBetType
        SyncLock MainForm.server
            Dim d As getKeepBetTypeDeleg = AddressOf getKeepBetType1

            ' The Object returned by Invoke is converted to Integer here before the lock is
            ' released.
            Dim ret As Integer = MainForm.Invoke(d, tabIndex)
            Return ret
        End SyncLock
    End Function

    Private Delegate Function getKeepBetTypeDeleg(ByVal tabIndex As Integer) As Integer
    ''' <summary>
    ''' When several boxes are checked, the first in the order keep, SP, tick offset in-play, tick
    ''' offset SP wins. With both of the first two checked the result is 1. A Nothing tab ends
    ''' without a Return and yields 0.
    ''' </summary>
    Public Function getKeepBetType1(ByVal tabIndex As Integer) As Integer
        Dim betTab As betfairTabPage = Nothing

        betTab = MainForm.TabControl1.TabPages(tabIndex)
        If Not IsNothing(betTab) Then

            If betTab.keepInPlayCheckbox.Checked Then
                Return 1
            ElseIf betTab.spInPlayCheckBox.Checked Then
                Return 2
            ElseIf betTab.keepTickOffsetInPlayCB.Checked Then
                Return 3
            ElseIf betTab.keepTickOffsetSPCB.Checked Then
                Return 4
            Else
                Return 0
            End If

        End If
    End Function

    ''' <summary>
    ''' Marshals a refresh rate change for one tab to the UI thread. The ip argument is not
    ''' forwarded.
    ''' </summary>
    Public Sub setRefreshRate(refRate As Double, ip As String, tabIndex As Integer) Implements IRemoteLib.IRemoteLib.setRefreshRate
        SyncLock MainForm.server
            Dim d As setRefreshRateDeleg = AddressOf setRefreshRate1

            MainForm.Invoke(d, refRate, tabIndex)
        End SyncLock

    End Sub

    Private Delegate Sub setRefreshRateDeleg(ByVal refRate As Double, ByVal tabIndex As Integer)
    Public Sub setRefreshRate1(ByVal refRate As Double, ByVal tabIndex As Integer)
        Dim betTab As betfairTabPage = Nothing

        betTab = MainForm.TabControl1.TabPages(tabIndex)
        If Not IsNothing(betTab) Then
            ' The rate is handed to the tab unchanged; any range checking is left to the tab.
            betTab.setRefreshRate(refRate)
        End If
    End Sub

    Public Function getExchangeRate() As Double Implements IRemoteLib.IRemoteLib.getExchangeRate
        SyncLock MainForm.server
            ' A lambda lets the stream's rate lookup for the session currency run on the UI thread
            ' without declaring a separate delegate type.
            Return MainForm.Invoke(Function() exchAPI.bfStream.getExchangeRate(sessionCurrency))
        End SyncLock
    End Function

    ''' <summary>
    ''' Any failure, including a bad tab index, returns 0. Callers such as getAllTradedVolume then
    ''' go on to request market 0.
    ''' </summary>
    Public Function getMarketId(ByVal tabIndex As Integer) As Integer Implements IRemoteLib.IRemoteLib.getMarketId
        Try
            SyncLock MainForm.server
                Dim d As getMarketIdDeleg = AddressOf getMarketId1
                Dim ret As Integer = MainForm.Invoke(d, tabIndex)
                Return ret
            End SyncLock
        Catch ex As Exception
            Return 0
        End Try
    End Function

    Private Delegate Function getMarketIdDeleg(ByVal tabIndex As Integer) As Integer
    Public Function getMarketId1(ByVal tabIndex As Integer) As Integer
        ' The cast throws InvalidCastException if the page is not a betfairTabPage, and the
        ' wrapper turns that into 0.
        Return CType(MainForm.TabControl1.TabPages(tabIndex), betfairTabPage).currentMarketId
    End Function

    Public Function getMarketName(tabIndex As Integer) As String Implements IRemoteLib.IRemoteLib.getMarketName
        Try
            SyncLock MainForm.server
                Dim d As getMarketNameDeleg = AddressOf getMarketName1

                ' The market name is returned as the tab holds it; failures become an empty
                ' string.
                Return MainForm.Invoke(d, tabIndex)
            End SyncLock
        Catch ex As Exception
            Return ""
        End Try
    End Function

    Private Delegate Function getMarketNameDeleg(ByVal tabIndex As Integer) As String
    Public Function getMarketName1(ByVal tabIndex As Integer) As String
        Return CType(MainForm.TabControl1.TabPages(tabIndex), betfairTabPage).currentMarket
    End Function

    Public Function getStartTime(tabIndex As Integer) As DateTime Implements IRemoteLib.IRemoteLib.getStartTime
        Try
            SyncLock MainForm.server
                Dim d As getStartTimeDeleg = AddressOf getStartTime1

                ' The DateTime comes back boxed from Invoke and is unboxed on return.
                Return MainForm.Invoke(d, tabIndex)
            End SyncLock
        Catch ex As Exception
            ' Nothing converts to DateTime.MinValue, so a failed lookup returns 1 January of year
            ' 1, not a null.
            Return Nothing
        End Try
    End Function

    Private Delegate Function getStartTimeDeleg(ByVal tabIndex As Integer) As DateTime
    Public Function getStartTime1(ByVal tabIndex As Integer) As DateTime
        Return CType(MainForm.TabControl1.TabPages(tabIndex), betfairTabPage).eventStart
    End Function

    Public Function getCommissionRate(tabIndex As Integer) As Decimal Implements IRemoteLib.IRemoteLib.getCommissionRate
        Try
            SyncLock MainForm.server
                Dim d As getCommissionRateDeleg = AddressOf getCommissionRate1

                Return MainForm.Invoke(d, tabIndex)
            End SyncLock
        Catch ex As Exception
            ' Nothing converts to a Decimal 0 here, which callers cannot tell apart from a real
            ' zero commission.
            Return Nothing
        End Try

    End Function
    Private Delegate Function getCommissionRateDeleg(ByVal tabIndex As Integer) As Decimal
    ''' <summary>
    ''' The tab's cached commission rate is used when non-zero. Otherwise the market's profit and
    ''' loss report is fetched for the applied commission, and -1 is returned on an error code or
    ''' exception. A genuine rate of 0 therefore triggers a fresh request on every call.
    ''' </summary>
    Public Function getCommissionRate1(ByVal tabIndex As Integer) As Decimal
        Dim tP As betfairTabPage, gmpr As GetMarketProfitAndLossResp
        tP = MainForm.TabControl1.TabPages(tabIndex)
        If tP.commissionRate <> 0 Then
            Return tP.commissionRate
        Else
            Try
                gmpr = bf.getMarketProfitAndLoss(tP.currentMarketId, tP.ausMarket, tP, 10000)
                If gmpr.errorCode = GetMarketProfitAndLossErrorEnum.OK Then
                    Return gmpr.commissionApplied
                Else
                    Return -1
                End If
            Catch ex As Exception
                Return -1
            End Try
        End If

    End Function

    Public Function getTabCount() As Integer Implements IRemoteLib.IRemoteLib.getTabCount
        Try
            SyncLock MainForm.server
                Dim d As getTabCountDeleg = AddressOf getTabCount1

                ' Returns 0 if Invoke throws, for example while the form is being disposed.
                Return MainForm.Invoke(d)
            End SyncLock
        Catch ex As Exception
            Return 0
        End Try
    End Function

    Private Delegate Function getTabCountDeleg() As Integer
    Public Function getTabCount1() As Integer
        Return MainForm.TabControl1.TabCount
    End Function


    'Get the selection id from the selection name
    '---------------------------------------------------------------------------------
    Private Delegate Function getSelectionIdDeleg(ByVal selec As String, ByVal tabIndex As Integer) As String
    ''' <summary>
    ''' Name to id lookup for a tab's runners, marshalled to the UI thread because it walks the
    ''' tab's BetsData table.
    ''' </summary>
    Private Function getSelectionId(ByVal selec As String, ByVal tabIndex As Integer) As String

        SyncLock MainForm.server
            Dim d As getSelectionIdDeleg = AddressOf getSelectionId1

            Return MainForm.Invoke(d, selec, tabIndex)
        End SyncLock

    End Function

    ''' <summary>
    ''' Returns the SelectionId of the first row whose Selection text equals selec. When no row
    ''' matches, or the tab lookup throws, an empty string is returned.
    ''' </summary>
    Public Function getSelectionId1(ByVal selec As String, ByVal tabIndex As Integer) As String
        Dim count As Integer, tP As betfairTabPage = Nothing
        Try
            tP = MainForm.TabControl1.TabPages(tabIndex)
            If Not IsNothing(tP) Then
                For count = 0 To tP.BetsData.Rows.Count - 1
                    If tP.BetsData.Rows(count).Item("Selection").ToString = selec Then
                        Return tP.BetsData.Rows(count).Item("SelectionId").ToString
                    End If
                Next
            End If
        Catch ex As Exception

        End Try
        Return ""
    End Function

    'Get the selection name from the selection id
    Public Function getSelectionName(selecId As String, tabIndex As Integer) As String Implements IRemoteLib.IRemoteLib.getSelectionName
        ' Reverse of getSelectionId: id to name, marshalled the same way.
        SyncLock MainForm.server
            Dim d As getSelectionNameDeleg = AddressOf getSelectionName1

            Return MainForm.Invoke(d, selecId, tabIndex)
        End SyncLock
    End Function
    Private Delegate Function getSelectionNameDeleg(ByVal selecId As String, ByVal tabIndex As Integer) As String
    ''' <summary>
    ''' Compares ids as text, so "123" matches but "0123" does not. The first matching row wins, and
    ''' no match or an error gives an empty string.
    ''' </summary>
    Public Function getSelectionName1(ByVal selecId As String, ByVal tabIndex As Integer) As String
        Dim count As Integer, tP As betfairTabPage = Nothing
        Try
            tP = MainForm.TabControl1.TabPages(tabIndex)
            If Not IsNothing(tP) Then
                For count = 0 To tP.BetsData.Rows.Count - 1
                    If tP.BetsData.Rows(count).Item("SelectionId").ToString = selecId Then
                        Return tP.BetsData.Rows(count).Item("Selection").ToString
                    End If
                Next
            End If
        Catch ex As Exception

        End Try
        Return ""
    End Function

    ''' <summary>
    ''' Reuses the isAusMarketDeleg type because its signature, an Integer in and a Boolean out,
    ''' matches.
    ''' </summary>
    Private Function isHistoricMarket(ByVal tabIndex As Integer) As Boolean
        SyncLock MainForm.server
            Dim d As isAusMarketDeleg = AddressOf isHistoricMarket1

            Dim ret As Boolean = MainForm.Invoke(d, tabIndex)
            Return ret
        End SyncLock
    End Function

    Private Delegate Function isAusMarketDeleg(ByVal tabIndex As Integer) As Boolean
    ''' <summary>
    ''' A missing tab or any exception reads as not historic, so callers take the live-market path
    ''' in those cases.
    ''' </summary>
    Public Function isHistoricMarket1(ByVal tabIndex As Integer) As Boolean
        Try
            Dim tP As betfairTabPage = Nothing
            tP = MainForm.TabControl1.TabPages(tabIndex)
            If Not IsNothing(tP) Then
                Return tP.historicMarket
            Else
                Return False
            End If
        Catch ex As Exception
            Return False
        End Try
    End Function

    Public Function getRefreshRate(ip As String, tabIndex As Integer) As Double Implements IRemoteLib.IRemoteLib.getRefreshRate
        SyncLock MainForm.server
            Dim d As getRefreshRateDeleg = AddressOf getRefreshRate1

            Return MainForm.Invoke(d, tabIndex)
        End SyncLock
    End Function

    Private Delegate Function getRefreshRateDeleg(ByVal tabIndex As Integer) As Double
    ''' <summary>
    ''' Reads the tab's refresh control value. An index outside the open tabs throws from TabPages
    ''' instead of reaching the Else.
    ''' </summary>
    Public Function getRefreshRate1(ByVal tabIndex As Integer) As Double
        Dim betTab As betfairTabPage = Nothing

        betTab = MainForm.TabControl1.TabPages(tabIndex)
        If Not IsNothing(betTab) Then
            Return betTab.refreshRate.Value
        Else
            Return 0
        End If

    End Function

    Private Delegate Function getInterfaceTypeDeleg(ByVal tabInfex As Integer) As Integer
    ''' <summary>
    ''' Reads the tab's current interface type on the UI thread; 0 is also returned when the tab
    ''' object is Nothing.
    ''' </summary>
    Public Function getInterfaceType(ByVal tabIndex As Integer) As Integer Implements IRemoteLib.IRemoteLib.getInterfaceType
        SyncLock MainForm.server
            Dim d As getInterfaceTypeDeleg = AddressOf getInterfaceType1

            Dim ret As Integer = MainForm.Invoke(d, tabIndex)
            Return ret
        End SyncLock
    End Function

    Private Delegate Sub setInterfaceTypeDeleg(ByVal tabIndex As Integer, ByVal interfaceType As Integer)
    Public Function getInterfaceType1(ByVal tabIndex As Integer) As Integer
        Dim betTab As betfairTabPage = Nothing

        betTab = MainForm.TabControl1.TabPages(tabIndex)

        If Not IsNothing(betTab) Then
            Return betTab.betfairInterfaceType
        Else
            Return 0
        End If

    End Function

    ''' <summary>
    ''' Private, yet callable by clients through the IRemoteLib interface, because an implementing
    ''' member is reached through the interface regardless of its access level.
    ''' </summary>
    Private Sub setInterfaceType(tabIndex As Integer, interfaceType As Integer) Implements IRemoteLib.IRemoteLib.setInterfaceType
        SyncLock MainForm.server
            Dim d As setInterfaceTypeDeleg = AddressOf setInterfaceType1

            MainForm.Invoke(d, tabIndex, interfaceType)
        End SyncLock
    End Sub
    Private Sub setInterfaceType1(ByVal tabIndex As Integer, ByVal interfaceType As Integer)
        Dim betTab As betfairTabPage = Nothing

        ' Only 0 and 1 are accepted; any other value returns silently with no change.
        If interfaceType < 0 Or interfaceType > 1 Then Exit Sub

        betTab = MainForm.TabControl1.TabPages(tabIndex)

        If Not IsNothing(betTab) Then
            ' The switch is triggered only when the requested type differs from the current one,
            ' so asking for the type already shown does nothing.
            If interfaceType <> betTab.betfairInterfaceType Then betTab.switchInterfaceClicked(True)
        End If

        Exit Sub


    End Sub

    ''' <summary>
    ''' Runs on the remote caller's thread under the server lock, without MainForm.Invoke, passing
    ''' the workbook and worksheet names through unchanged.
    ''' </summary>
    Public Sub processExcelTriggers(ByVal workbookName As String, worksheetName As String) Implements IRemoteLib.IRemoteLib.processExcelTriggers

        SyncLock MainForm.server
            processExcelTriggersCOM(workbookName, worksheetName)
        End SyncLock


    End Sub

    ''' <summary>
    ''' AddressOf picks the one-argument cancelAllBets overload because it must match
    ''' cancelAllBetsDeleg. The remote overload with ip is never the target.
    ''' </summary>
    Public Function cancelAllBets(ip As String, tabIndex As Integer) As String Implements IRemoteLib.IRemoteLib.cancelAllBets

        SyncLock MainForm.server
            Dim d As cancelAllBetsDeleg = AddressOf cancelAllBets

            Return MainForm.Invoke(d, tabIndex)
        End SyncLock
    End Function

    Private Delegate Function cancelAllBetsDeleg(ByVal tabIndex As Integer) As String
    ''' <summary>
    ''' Cancels the tab's unmatched bets and returns an empty string on success or "INVALID MARKET"
    ''' when the tab object is Nothing.
    ''' </summary>
    Public Function cancelAllBets(ByVal tabIndex As Integer) As String
        Dim tP As betfairTabPage = Nothing

        tP = MainForm.TabControl1.TabPages(tabIndex)
        If Not IsNothing(tP) Then
            tP.cancelUnmatched(True, "", "", True)
            Return ""
        Else
            Return "INVALID MARKET"
        End If
    End Function

    Public Function cancelBet(ref As String, tabIndex As Integer, ip As String, eventid As Integer) As Double Implements IRemoteLib.IRemoteLib.cancelBet
        SyncLock MainForm.server
            ' Overload resolution against cancelBetDeleg selects the three-argument cancelBet
            ' below.
            Dim d As cancelBetDeleg = AddressOf cancelBet

            Return MainForm.Invoke(d, ref, tabIndex, eventid)
        End SyncLock
    End Function
    Private Delegate Function cancelBetDeleg(ByVal ref As String, ByVal tabIndex As Integer, ByVal eventId As Integer) As Double
    ''' <summary>
    ''' Returns the size cancelled for one bet. A failed bet, an exception, or a non-OK response all
    ''' come back as 0, the last through Nothing converting to Double.
    ''' </summary>
    Public Function cancelBet(ByVal ref As String, ByVal tabIndex As Integer, ByVal eventId As Integer) As Double
        Dim cbr As CancelBetsResp, cb(0) As CancelBets, tP As betfairTabPage = Nothing, searchMarketId As Integer

        Try
            tP = MainForm.TabControl1.TabPages(tabIndex)

            'Will pass market id to the cancel bets command
            cb(0) = New CancelBets

            ' Val parses leading digits, so "123abc" becomes 123 and non-numeric text becomes 0.
            cb(0).betId = Val(ref)
            ' eventId 0 means the tab's current market is searched; any other value is used as the
            ' market id directly.
            If eventId = 0 Then searchMarketId = tP.currentMarketId Else searchMarketId = eventId
            cbr = bf.cancelBets(cb, CStr(searchMarketId), False, 0, tP.ausMarket, 30000)

            If cbr.errorCode = CancelBetsErrorEnum.OK Then
                If cbr.betResults(0).success = True Then
                    Return cbr.betResults(0).sizeCancelled
                Else
                    Return 0
                End If
            End If
            Return Nothing
        Catch ex As Exception
            Return 0

        End Try

    End Function

#Region "COMCommands"

    '-----------------------------------------------------------------------------------------
    'Get the available and total balance
    '-----------------------------------------------------------------------------------------
    Public Function getBalance(exchangeId As Integer, ip As String) As String Implements IRemoteLib.IRemoteLib.getBalance
        ' Uses a fresh API client per call. On success the result has three pipe-separated fields,
        ' available balance, balance and exposure; a non-OK code or exception returns Nothing.
        SyncLock MainForm.server
            Dim bfAPI As New BetfairAPI(False)

            Try
                ' exchangeId = 2 is evaluated as a Boolean, so only id 2 passes True for that
                ' argument.
                Dim gafr As GetAccountFundsResp = bfAPI.getAccountFunds(exchangeId = 2, 30000, True, False, False)         'tP.ausMarket may be null here.
                If gafr.errorCode = GetAccountFundsErrorEnum.OK Then        'tP.ausMarket may be null here.
                    Return gafr.availBalance & "|" & gafr.balance & "|" & gafr.exposure
                Else
                    Return Nothing
                End If
            Catch ex As Exception
                Return Nothing
            End Try
        End SyncLock
    End Function

    '-----------------------------------------------------------------------------------------
    'Get the current bets bet on a particular selection, and odds.
    '-----------------------------------------------------------------------------------------
    Public Function getBet(ip As String, ref As String, exchangeId As Integer) As String Implements IRemoteLib.IRemoteLib.getBet
        ' Fetches one bet by ref with its own API client and returns its fields pipe-separated.
        ' Any exception from the fetch is replaced by a "Timed out" exception, so the remote
        ' caller never sees the original cause.
        SyncLock MainForm.server
            Dim bfAPI As New BetfairAPI(True), gbr As GetBetResp

            Try                                                                     'Should never cause an error, as the exchange id shouldn't change from the bet placement stage.
                'GetBet should be called outside the critical region created for the current event, as re-entrancy messaging is used to update the exchange prices.
                gbr = bfAPI.getBet(Val(ref), False, True, 30000, True)
            Catch ex As Exception
                Throw New Exception("Timed out")
            End Try

            If gbr.errorCode = GetBetErrorEnum.OK Then                              'tP.ausMarket may be null here
                ' When the requested size is 0 but a BSP liability is set, the liability is
                ' reported in the requested size field so clients see a non-zero amount.
                If gbr.bet.bspLiability <> 0 And gbr.bet.requestedSize = 0 Then gbr.bet.requestedSize = gbr.bet.bspLiability
                ' Success text has 15 fields, bet id first and the error code name last;
                ' matchedDate is converted to local time first.
                Return gbr.bet.betId.ToString & "|" & gbr.bet.avgPrice & "|" & gbr.bet.betStatus.ToString & "|" & gbr.bet.betType.ToString & "|" & gbr.bet.betCategoryType.ToString & _
                    "|" & gbr.bet.matchedDate.ToLocalTime & "|" & gbr.bet.matchedSize & "|" & gbr.bet.price & "|" & gbr.bet.remainingSize & "|" & gbr.bet.requestedSize & "|" & gbr.bet.selectionId & _
                    "|" & gbr.bet.selectionName & "|" & gbr.bet.profitAndLoss & "|" & _
                    gbr.bet.marketId.ToString & "|" & gbr.errorCode.ToString
            Else
                ' Twelve pipes give 13 fields, against 15 on success. A parser splitting on "|"
                ' should take the error code from the last field, not from a fixed position.
                Return "||||||||||||" & gbr.errorCode.ToString
            End If
        End SyncLock
    End Function
    ''' <summary>
    ''' In background mode the refs go to getBetStatusThread and an empty string returns at once,
    ''' with results delivered to getBetStatusComplete listeners. Otherwise every bet is queried
    ''' here and one record per ref is returned, joined by "~".
    ''' </summary>
    Public Function getBetStatus(ip As String, ref() As String, inBackground As Boolean) As String Implements IRemoteLib.IRemoteLib.getBetStatus
        SyncLock MainForm.server
            Dim gbr() As GetBetResp, retStr As String = "", count As Integer

            If inBackground Then
                Dim th As New Threading.Thread(AddressOf getBetStatusThread)
                th.IsBackground = True
                th.Start(ref)
                Return retStr
            Else
                Dim newExchAPI As New exchAPI

                Try
                    ' The query goes through the shared exchAPI field. Any exception becomes a
                    ' "Timed out" exception thrown to the caller.
                    gbr = exchAPI.getBets(ref, False, False, True, False)
                Catch ex As Exception
                    Throw New Exception("Timed out")
                End Try

                For Each b As GetBetResp In gbr
                    count = count + 1
                    If b.errorCode = GetBetErrorEnum.OK Then
                        ' Same BSP substitution and field layout as getBet, applied to each
                        ' response.
                        If b.bet.bspLiability <> 0 And b.bet.requestedSize = 0 Then b.bet.requestedSize = b.bet.bspLiability
                        retStr = retStr & b.bet.betId.ToString & "|" & b.bet.avgPrice & "|" & b.bet.betStatus.ToString & "|" & b.bet.betType.ToString & "|" & b.bet.betCategoryType.ToString & _
                            "|" & b.bet.matchedDate.ToLocalTime & "|" & b.bet.matchedSize & "|" & b.bet.price & "|" & b.bet.remainingSize & "|" & b.bet.requestedSize & _
                            "|" & b.bet.selectionId & "|" & b.bet.selectionName & "|" & b.bet.profitAndLoss & "|" & b.bet.marketId.ToString & "|" & b.errorCode.ToString
                    Else
                        retStr = retStr & "||||||||||||" & b.errorCode.ToString
                    End If
                    ' The separator goes only between records. Three refs give "A~B~C" with no
                    ' trailing tilde, and a single ref gives no tilde at all.
                    If count < gbr.Length Then retStr = retStr & "~"
                Next
            End If
            Return retStr
        End SyncLock
    End Function
    ''' <summary>
    ''' Background twin of getBetStatus. It builds the same tilde-joined text without holding
    ''' MainForm.server and delivers it to every getBetStatusComplete listener.
    ''' </summary>
    Private Sub getBetStatusThread(ByVal ref() As String)
        Dim gbr() As GetBetResp, count As Integer

        Try
            Dim newExchAPI As New exchAPI
            Dim retStr As String = ""
            Try
                gbr = exchAPI.getBets(ref, False, False, True, False)
            Catch ex As Exception
                ' Thrown inside the outer Try, so a failed query is only logged and no listener is
                ' called for these refs.
                Throw New Exception("Timed out")
            End Try

            For Each b As GetBetResp In gbr
                count = count + 1
                If b.errorCode = GetBetErrorEnum.OK Then
                    If b.bet.bspLiability <> 0 And b.bet.requestedSize = 0 Then b.bet.requestedSize = b.bet.bspLiability
                    retStr = retStr & b.bet.betId.ToString & "|" & b.bet.avgPrice & "|" & b.bet.betStatus.ToString & "|" & b.bet.betType.ToString & "|" & b.bet.betCategoryType.ToString & _
                        "|" & b.bet.matchedDate.ToLocalTime & "|" & b.bet.matchedSize & "|" & b.bet.price & "|" & b.bet.remainingSize & "|" & b.bet.requestedSize & _
                        "|" & b.bet.selectionId & "|" & b.bet.selectionName & "|" & b.bet.profitAndLoss & "|" & b.bet.marketId.ToString & "|" & b.errorCode.ToString
                Else
                    retStr = retStr & "||||||||||||" & b.errorCode.ToString
                End If
                If count < gbr.Length Then retStr = retStr & "~"
            Next

            ' A listener may add or remove listeners from inside its callback, because it is
            ' invoked on the snapshot returned by listeners rather than on the live list.
            SyncLock callBackSync
                ' Each listener has its own Try, so a listener that throws does not stop the
                ' remaining listeners from being called for this result.
                For Each listener In listeners(getBetStatusCompleteCallBack_)
                    Try
                        listener.Invoke(retStr)
                        removeCallBackError("getBetStatusComplete")
                    Catch ex As Exception
                        logCallBackError("getBetStatusComplete", ex.ToString)
                    End Try
                Next
            End SyncLock
        Catch ex As Exception
            logDiagnostic(Nothing, ex.ToString, Nothing)
        End Try
    End Sub
    '-----------------------------------------------------------------------------------------
    'Update a bet.
    '-----------------------------------------------------------------------------------------

    Function updateBet(ip As String, ref As String, oldOdds As Double, oldStake As Double, newOdds As Double, newStake As Double, exchangeId As Integer) As String Implements IRemoteLib.IRemoteLib.updateBet
        ' Changes one bet's price and size. The bet is fetched first to learn its market id, which
        ' the update call needs. The result is "newBetId|sizeCancelled|resultCode", or just the
        ' error code name when the request fails.
        SyncLock MainForm.server
            Dim bfAPI As New BetfairAPI(True), ub(0) As UpdateBets, gbr As GetBetResp, ubr As UpdateBetsResp

            ub(0) = New UpdateBets

            ub(0).betId = Val(ref)
            ub(0).newPrice = newOdds
            ub(0).newSize = newStake
            ub(0).oldPrice = oldOdds
            ub(0).oldSize = oldStake

            Try
                ' The exchange flag comes from exchangeId = 2, the same rule as getBalance. Any
                ' exception from either call is reported as "Timed out".
                gbr = bfAPI.getBet(Val(ref), exchangeId = 2, False, 30000, True)                               'tP.ausMarket may be null here.
                ubr = bfAPI.updateBets(ub, CStr(gbr.bet.marketId), False, 0, CBool(exchangeId = 2), Nothing, 30000, Nothing)
            Catch ex As Exception
                Throw New Exception("Timed out")
            End Try

            If ubr.errorCode = UpdateBetsErrorEnum.OK Then
                Return ubr.betResults(0).newBetId.ToString & "|" & ubr.betResults(0).sizeCancelled.ToString & "|" & ubr.betResults(0).resultCode.ToString
            Else
                Return ubr.errorCode.ToString
            End If
        End SyncLock
    End Function
#End Region
#End Region

    ''' <summary>
    ''' Remote entry that is not part of IRemoteLib. AddressOf resolves to the three-argument
    ''' loadQuickPickList overload because it matches loadQuickPickListDeleg.
    ''' </summary>
    Public Function loadQuickPickList(ByVal marketType As Byte, ip As String, ByVal tabIndex As Integer, ByVal clearExisting As Boolean) As String
        SyncLock MainForm.server
            Dim d As loadQuickPickListDeleg = AddressOf loadQuickPickList

            Dim ret As String = MainForm.Invoke(d, marketType, tabIndex, clearExisting)
            Return ret
        End SyncLock
    End Function

    '-----------------------------------------------------------------------------
    'Add a market to the quick pick list
    '-----------------------------------------------------------------------------
    Public Function addMarketToQuickPick(ip As String, ByVal marketId As String, ByVal tabIndex As Integer) As Boolean
        SyncLock MainForm.server
            Dim d As addMarketToQuickPickMainThreadDeleg = AddressOf addMarketToQuickPickMainThread

            ' The Boolean from the UI thread comes back boxed in Invoke's Object result.
            Return MainForm.Invoke(d, marketId, tabIndex)
        End SyncLock
    End Function
    'Used to run addMarkettToQuickPick in the main program thread in order
    'to gain access to - MainForm.selectMarketTreeFrm. 
    'Otherwise get obscure errors like 'iterator has changed 'blah' blah'
    Private Delegate Function addMarketToQuickPickMainThreadDeleg(ByVal marketId As String, ByVal tabIndex As Integer) As Boolean
    ''' <summary>
    ''' Adds the tree node for marketId to the tab's quick pick list and re-sorts it. Any failure,
    ''' including a bad tab index, returns False.
    ''' </summary>
    Public Function addMarketToQuickPickMainThread(ByVal marketId As String, ByVal tabIndex As Integer) As Boolean
        Try
            Dim tP As betfairTabPage, ete As eventTreeNode

            tP = MainForm.TabControl1.TabPages(tabIndex)

            ete = MainForm.selectMarketTreeFrm.selectMarketTree.getNodeByMarketId(marketId, True)

            tP.quickPickList.addMarket(ete)

            tP.sortQuickPickList()
            addMarketToQuickPickMainThread = True

        Catch ex As Exception
            addMarketToQuickPickMainThread = False
        End Try
    End Function

    '-----------------------------------------------------------------------------
    'Clear the quick pick list
    '-----------------------------------------------------------------------------
    Public Function clearQuickPick(ip As String, ByVal tabIndex As Integer) As Boolean
        SyncLock MainForm.server
            Dim d As clearQuickPickMainThreadDeleg = AddressOf clearQuickPickMainThread

            Return MainForm.Invoke(d, tabIndex)
        End SyncLock
    End Function
    Private Delegate Function clearQuickPickMainThreadDeleg(ByVal tabIndex As Integer) As Boolean
    ''' <summary>
    ''' Empties the tab's quick pick list on the UI thread; False covers a bad index or a failed
    ''' cast.
    ''' </summary>
    Private Function clearQuickPickMainThread(ByVal tabIndex As Integer) As Boolean
        Try

            CType(MainForm.TabControl1.TabPages(tabIndex), betfairTabPage).quickPickList.clearList()
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    'Refresh the runner/market list.
    '-----------------------------------------------------------------------------
    Public Function refreshMarkets(ip As String) As Boolean Implements IRemoteLib.IRemoteLib.refreshMarkets
        ' refreshMarkets1 returns Boolean while the delegate type returns String, so the result
        ' travels as "True" or "False" and is converted back to Boolean on return.
        SyncLock MainForm.server
            Dim d As refreshMarketsDeleg = AddressOf refreshMarkets1

            Return MainForm.Invoke(d)
        End SyncLock
    End Function
    Public Delegate Function refreshMarketsDeleg() As String
    Public Function refreshMarkets1() As Boolean
        Try
            Dim secondsDiff As Integer = -1

            If False And Not lastRefreshMarketsTime.Year = 1 Then secondsDiff = DateDiff(DateInterval.Second, lastRefreshMarketsTime, Now)

            If secondsDiff = -1 Or secondsDiff >= 120 Then
                ' updateComplete is reset before listMarkets so the wait below covers this
                ' refresh. DoEvents keeps the UI thread pumping messages meanwhile; the loop ends
                ' only once the tree sets updateComplete.
                MainForm.selectMarketTreeFrm.selectMarketTree.updateComplete = False
                lastRefreshMarketsTime = Now
                MainForm.selectMarketTreeFrm.selectMarketTree.listMarkets(True)
                Do
                    Application.DoEvents()
                Loop While MainForm.selectMarketTreeFrm.selectMarketTree.updateComplete = False

                ' The tree's own success flag is returned, so a refresh that finished with errors
                ' reports False.
                Return MainForm.selectMarketTreeFrm.selectMarketTree.lastRefreshSuccess
            Else
                logDiagnostic(Nothing, "refreshMarkets() COM function ignored because last request was less than 2 minutes ago.", Nothing)
            End If
        Catch ex As Exception
        End Try
        ' An exception anywhere in the refresh also yields False.
        Return False
    End Function

    '-----------------------------------------------------------------------------
    'Open the next QuickPick list market
    '-----------------------------------------------------------------------------
    Public Delegate Function openNextQuickPickMarketDeleg(tabIndex As Integer) As String
    Public Function openNextQuickPickMarket(ip As String, tabIndex As Integer) As String Implements IRemoteLib.IRemoteLib.openNextQuickPickMarket
        SyncLock MainForm.server
            Dim d As openNextQuickPickMarketDeleg = AddressOf openNextQuickPickMarketMainThread

            Return MainForm.Invoke(d, tabIndex)
        End SyncLock
    End Function
    ''' <summary>
    ''' selecIndex -1 means nothing is selected yet, and "next" then picks the first item. Before an
    ''' item is selected its marketResp is cleared. With 5 items at index 2 the index becomes 3; at
    ''' index 4 "LAST_MARKET" is returned and nothing changes.
    ''' </summary>
    Public Function openNextQuickPickMarketMainThread(ByVal tabIndex As Integer) As String
        Try
            Dim tP As betfairTabPage = Nothing

            tP = MainForm.TabControl1.TabPages(tabIndex)
            If Not IsNothing(tP) Then
                If tP.quickPickList.selecIndex = -1 Then
                    If tP.quickPickList.Items.Count > 0 Then
                        CType(tP.quickPickList.itemsList(0), AutoSelectMarketDetails).marketResp = Nothing
                        tP.quickPickList.selecIndex = 0
                    Else
                        Return "NO_MARKETS"
                    End If
                Else
                    If tP.quickPickList.selecIndex < tP.quickPickList.Items.Count - 1 Then
                        CType(tP.quickPickList.itemsList(tP.quickPickList.selecIndex + 1), AutoSelectMarketDetails).marketResp = Nothing
                        tP.quickPickList.selecIndex = tP.quickPickList.selecIndex + 1
                    Else
                        Return "LAST_MARKET"
                    End If
                End If
                Return "OK"
            Else
                Return "INVALID_TAB_INDEX"
            End If
        Catch ex As Exception
            Return "UNKNOWN_ERROR"
        End Try
    End Function

    Public Function openPreviousQuickPickMarket(ip As String, tabIndex As Integer) As String Implements IRemoteLib.IRemoteLib.openPreviousQuickPickMarket
        SyncLock MainForm.server
            Dim d As openPreviousMarketDeleg = AddressOf openPreviousQuickPickMarketMainThread

            Return MainForm.Invoke(d, tabIndex)
        End SyncLock
    End Function
    'Open the previous market
    Public Delegate Function openPreviousMarketDeleg(ByVal tabIndex As Integer) As String
    ''' <summary>
    ''' Mirror of the next-market logic. From no selection it jumps to the last item, and at index 0
    ''' it returns "FIRST_MARKET" without changing anything.
    ''' </summary>
    Public Function openPreviousQuickPickMarketMainThread(ByVal tabIndex As Integer) As String
        Try
            Dim tP As betfairTabPage = Nothing

            tP = MainForm.TabControl1.TabPages(tabIndex)
            If Not IsNothing(tP) Then
                If tP.quickPickList.selecIndex = -1 Then
                    If tP.quickPickList.Items.Count > 0 Then
                        CType(tP.quickPickList.itemsList(tP.quickPickList.Items.Count - 1), AutoSelectMarketDetails).marketResp = Nothing
                        tP.quickPickList.selecIndex = tP.quickPickList.Items.Count - 1
                    Else
                        Return "NO_MARKETS"
                    End If
                Else
                    If tP.quickPickList.selecIndex > 0 Then
                        CType(tP.quickPickList.itemsList(tP.quickPickList.selecIndex - 1), AutoSelectMarketDetails).marketResp = Nothing
                        tP.quickPickList.selecIndex = tP.quickPickList.selecIndex - 1
                    Else
                        Return "FIRST_MARKET"
                    End If
                End If
                Return "OK"
            Else
                Return "INVALID_TAB_INDEX"
            End If
        Catch ex As Exception
            Return "UNKNOWN_ERROR"
        End Try
    End Function

    Public Function openFirstQuickPickMarket(ip As String, tabIndex As Integer) As String Implements IRemoteLib.IRemoteLib.openFirstQuickPickMarket
        SyncLock MainForm.server
            Dim d As openFirstQuickPickMarketDeleg = AddressOf openFirstQuickPickMarketMainThread

            Return MainForm.Invoke(d, tabIndex)
        End SyncLock
    End Function
    'Open the first market
    Public Delegate Function openFirstQuickPickMarketDeleg(ByVal tabIndex As Integer) As String
    ''' <summary>
    ''' Selects item 0 whatever the current selection, clearing its marketResp first; an empty list
    ''' returns "NO_MARKETS".
    ''' </summary>
    Public Function openFirstQuickPickMarketMainThread(ByVal tabIndex As Integer) As String
        Try
            Dim tP As betfairTabPage = Nothing

            tP = MainForm.TabControl1.TabPages(tabIndex)
            If Not IsNothing(tP) Then
                If tP.quickPickList.Items.Count > 0 Then
                    CType(tP.quickPickList.itemsList(0), AutoSelectMarketDetails).marketResp = Nothing
                    tP.quickPickList.selecIndex = 0
                Else
                    Return "NO_MARKETS"
                End If
                Return "OK"
            Else
                Return "INVALID_TAB_INDEX"
            End If
        Catch ex As Exception
            Return "UNKNOWN_ERROR"
        End Try
    End Function

    '-----------------------------------------------------------------------------
    'Open the last QuickPick market
    '-----------------------------------------------------------------------------
    Public Function openLastQuickPickMarket(ip As String, tabIndex As Integer) As String Implements IRemoteLib.IRemoteLib.openLastQuickPickMarket
        SyncLock MainForm.server
            Dim d As openLastQuickPickMarketDeleg = AddressOf openLastQuickPickMarketMainThread

            Return MainForm.Invoke(d, tabIndex)
        End SyncLock
    End Function
    Public Delegate Function openLastQuickPickMarketDeleg(ByVal tabIndex As Integer) As String
    ''' <summary>
    ''' Selects the last item, index Count - 1, after clearing its marketResp. An empty list returns
    ''' "NO_MARKETS", and a failed lookup returns "UNKNOWN_ERROR".
    ''' </summary>
    Public Function openLastQuickPickMarketMainThread(ByVal tabIndex As Integer) As String
        Dim tP As betfairTabPage = Nothing

        Try
            tP = MainForm.TabControl1.TabPages(tabIndex)
            If Not IsNothing(tP) Then
                If tP.quickPickList.Items.Count > 0 Then
                    CType(tP.quickPickList.itemsList(tP.quickPickList.Items.Count - 1), AutoSelectMarketDetails).marketResp = Nothing
                    tP.quickPickList.selecIndex = tP.quickPickList.Items.Count - 1
                Else
                    Return "NO_MARKETS"
                End If
                Return "OK"
            Else
                Return "INVALID_TAB_INDEX"
            End If
        Catch ex As Exception
            Return "UNKNOWN_ERROR"
        End Try
    End Function

    '-----------------------------------------------------------------------------
    'Load the QuickPick list.
    'Doesn't seem to be possible to have an out parameter for a Delegate function in
    'order to synchronously pass back the result. Hence, have to return string instead after using Invoke
    '-----------------------------------------------------------------------------

    Private Delegate Function loadQuickPickListDeleg(ByVal marketType As Byte, ByVal tabIndex As Integer, ByVal clearExisting As Boolean) As String
    ''' <summary>
    ''' Fills the tab's quick pick list with one predefined market group, refreshing the market tree
    ''' first when it is stale. Returns an empty string on success, "INVALID MARKET" for a Nothing
    ''' tab, or the exception text.
    ''' </summary>
    Public Function loadQuickPickList(ByVal marketType As Byte, ByVal tabIndex As Integer, ByVal clearExisting As Boolean) As String
        Try
            Dim tP As betfairTabPage = Nothing

            tP = MainForm.TabControl1.TabPages(tabIndex)

            If Not IsNothing(tP) Then

                ' The tree is refreshed only when its last refresh is at least 5 minutes old; this
                ' call then waits on updateComplete with DoEvents, like refreshMarkets1.
                If DateDiff(DateInterval.Minute, MainForm.selectMarketTreeFrm.selectMarketTree.lastRefreshTime, Now) >= 5 Then         'This is required as the default number of minutes for auto-refresh is 10, so the filter list box won't get populated.
                    MainForm.selectMarketTreeFrm.selectMarketTree.updateComplete = False
                    tP.listMarkets(True, Nothing)
                    Do
                        Application.DoEvents()
                    Loop While MainForm.selectMarketTreeFrm.selectMarketTree.updateComplete = False

                End If

                ' With clearExisting False the new markets are appended to what the list already
                ' holds.
                If clearExisting = True Then
                    tP.quickPickList.clearList()
                End If

                ' Codes 1 to 35 each map to one named market group. Any other code adds nothing
                ' and still returns an empty string.
                Select Case marketType
                    Case 1
                        tP.addMarkets("UK WIN", My.Settings.autoLoadMarketsVenuesSeparate, False, Nothing, False, "", Nothing, "", False)
                    Case 2
                        tP.addMarkets("UK PLACE", My.Settings.autoLoadMarketsVenuesSeparate, False, Nothing, False, "", Nothing, "", False)
                    Case 3
                        tP.addMarkets("IRE WIN", My.Settings.autoLoadMarketsVenuesSeparate, False, Nothing, False, "", Nothing, "", False)
                    Case 4
                        tP.addMarkets("IRE PLACE", My.Settings.autoLoadMarketsVenuesSeparate, False, Nothing, False, "", Nothing, "", False)
                    Case 5
                        tP.addMarkets("US WIN", My.Settings.autoLoadMarketsVenuesSeparate, False, Nothing, False, "", Nothing, "", False)
                    Case 6
                        tP.addMarkets("US PLACE", My.Settings.autoLoadMarketsVenuesSeparate, False, Nothing, False, "", Nothing, "", False)
                    Case 7
                        tP.addMarkets("AUS WIN", My.Settings.autoLoadMarketsVenuesSeparate, False, Nothing, False, "", Nothing, "", False)
                    Case 8
                        tP.addMarkets("AUS PLACE", My.Settings.autoLoadMarketsVenuesSeparate, False, Nothing, False, "", Nothing, "", False)
                    Case 9
                        tP.addMarkets("RSA WIN", My.Settings.autoLoadMarketsVenuesSeparate, False, Nothing, False, "", Nothing, "", False)
                    Case 10
                        tP.addMarkets("GREYHOUNDS WIN", My.Settings.autoLoadMarketsVenuesSeparate, False, Nothing, False, "", Nothing, "", False)
                    Case 11
                        tP.addMarkets("AUS WIN GALLOPS", My.Settings.autoLoadMarketsVenuesSeparate, False, Nothing, False, "", Nothing, "", False)
                    Case 12
                        tP.addMarkets("AUS WIN HARNESS", My.Settings.autoLoadMarketsVenuesSeparate, False, Nothing, False, "", Nothing, "", False)
                    Case 13
                        tP.addMarkets("AUS PLACE GALLOPS", My.Settings.autoLoadMarketsVenuesSeparate, False, Nothing, False, "", Nothing, "", False)
                    Case 14
                        tP.addMarkets("AUS PLACE HARNESS", My.Settings.autoLoadMarketsVenuesSeparate, False, Nothing, False, "", Nothing, "", False)
                    Case 15
                        tP.addMarkets("NZL WIN", My.Settings.autoLoadMarketsVenuesSeparate, False, Nothing, False, "", Nothing, "", False)
                    Case 16
                        tP.addMarkets("NZL PLACE", My.Settings.autoLoadMarketsVenuesSeparate, False, Nothing, False, "", Nothing, "", False)
                    Case 17
                        tP.addMarkets("NZL WIN GALLOPS", My.Settings.autoLoadMarketsVenuesSeparate, False, Nothing, False, "", Nothing, "", False)
                    Case 18
                        tP.addMarkets("NZL WIN HARNESS", My.Settings.autoLoadMarketsVenuesSeparate, False, Nothing, False, "", Nothing, "", False)
                    Case 19
                        tP.addMarkets("RSA PLACE", My.Settings.autoLoadMarketsVenuesSeparate, False, Nothing, False, "", Nothing, "", False)
                    Case 20
                        tP.addMarkets("UAE WIN", My.Settings.autoLoadMarketsVenuesSeparate, False, Nothing, False, "", Nothing, "", False)
                    Case 21
                        tP.addMarkets("UAE PLACE", My.Settings.autoLoadMarketsVenuesSeparate, False, Nothing, False, "", Nothing, "", False)
                    Case 22
                        tP.addMarkets("FRA WIN", My.Settings.autoLoadMarketsVenuesSeparate, False, Nothing, False, "", Nothing, "", False)
                    Case 23
                        tP.addMarkets("FRA PLACE", My.Settings.autoLoadMarketsVenuesSeparate, False, Nothing, False, "", Nothing, "", False)
                    Case 24
                        tP.addMarkets("GER WIN", My.Settings.autoLoadMarketsVenuesSeparate, False, Nothing, False, "", Nothing, "", False)
                    Case 25
                        tP.addMarkets("GER PLACE", My.Settings.autoLoadMarketsVenuesSeparate, False, Nothing, False, "", Nothing, "", False)
                    Case 26
                        tP.addMarkets("GREYHOUNDS PLACE", My.Settings.autoLoadMarketsVenuesSeparate, False, Nothing, False, "", Nothing, "", False)
                    Case 27
                        tP.addMarkets("GREYHOUNDS WIN BAGS", My.Settings.autoLoadMarketsVenuesSeparate, False, Nothing, False, "", Nothing, "", False)
                    Case 28
                        tP.addMarkets("GREYHOUNDS WIN EVENING", My.Settings.autoLoadMarketsVenuesSeparate, False, Nothing, False, "", Nothing, "", False)
                    Case 29
                        tP.addMarkets("GREYHOUNDS WIN TELEVISED", My.Settings.autoLoadMarketsVenuesSeparate, False, Nothing, False, "", Nothing, "", False)
                    Case 30
                        tP.addMarkets("AUS GREYHOUNDS WIN", My.Settings.autoLoadMarketsVenuesSeparate, False, Nothing, False, "", Nothing, "", False)
                    Case 31
                        tP.addMarkets("GREYHOUNDS FC", My.Settings.autoLoadMarketsVenuesSeparate, False, Nothing, False, "", Nothing, "", False)
                    Case 32
                        tP.addMarkets("SOCCER", My.Settings.autoLoadMarketsVenuesSeparate, False, Nothing, False, "", Nothing, "", False)
                    Case 33
                        tP.addMarkets("SOCCER CS", My.Settings.autoLoadMarketsVenuesSeparate, False, Nothing, False, "", Nothing, "", False)
                    Case 34
                        tP.addMarkets("TENNIS", My.Settings.autoLoadMarketsVenuesSeparate, False, Nothing, False, "", Nothing, "", False)
                    Case 35
                        tP.addMarkets("MLB BASEBALL", My.Settings.autoLoadMarketsVenuesSeparate, False, Nothing, False, "", Nothing, "", False)
                End Select
            Else
                Return "INVALID MARKET"
            End If

        Catch ex As Exception
            ' Errors are returned as the full exception text rather than thrown, so the remote
            ' caller must inspect the string.
            Return ex.ToString
        End Try

        Return ""

    End Function

    ''' <summary>
    ''' Marshals the auto-select settings for one tab to the UI thread; overload resolution picks
    ''' the three-argument method below.
    ''' </summary>
    Public Function setQuickPickAutoSelect(waitUntilAfterOff As Boolean, timeBeforeOff As Integer, ip As String, tabIndex As Integer) As String Implements IRemoteLib.IRemoteLib.setQuickPickAutoSelect
        SyncLock MainForm.server
            Dim d As setQuickPickAutoSelectDeleg = AddressOf setQuickPickAutoSelect

            Return MainForm.Invoke(d, waitUntilAfterOff, timeBeforeOff, tabIndex)
        End SyncLock
    End Function
    Private Delegate Function setQuickPickAutoSelectDeleg(ByVal waitUntilAfterOff As Boolean, ByVal timeBeforeOff As Integer, ByVal tabIndex As Integer) As String
    ''' <summary>
    ''' Applies the two auto-select settings to the tab and mirrors them in the main menu's check
    ''' marks. An empty string means success.
    ''' </summary>
    Public Function setQuickPickAutoSelect(ByVal waitUntilAfteractualOff As Boolean, ByVal timeBeforeOff As Integer, ByVal tabIndex As Integer) As String
        Try
            Dim tP As betfairTabPage = Nothing
            tP = MainForm.TabControl1.TabPages(tabIndex)
            If Not IsNothing(tP) Then
                tP.waitUntilAfterActualOff = waitUntilAfteractualOff
                MainForm.MenuItem29.Checked = tP.waitUntilAfterActualOff

                ' -1 turns auto-selection off and resets the offset to 0. Any other value,
                ' including 0, is stored as the offset and turns auto-selection on.
                If timeBeforeOff <> -1 Then             'This is the signal to disable the auto-select feature.
                    tP.selectMarketOffset = timeBeforeOff
                    tP.autoSelectMarkets = True
                Else
                    tP.selectMarketOffset = 0
                    tP.autoSelectMarkets = False
                End If
                MainForm.MenuItem30.Checked = tP.autoSelectMarkets

                tP.updateQuickPickIndicators()     'Automatically updates the menu items in the menu in the right-click selection indicator panel, as well as writing the form details to the settings file.
            Else
                Return "INVALID MARKET"
            End If
            Return ""
        Catch ex As Exception
            Return ex.ToString
        End Try

    End Function

#Region "CallBackErrorReporting"

    ''' <summary>
    ''' Logs only the first failure of each callback type. If pricesUpdated fails 50 times in a row,
    ''' one entry is written; after a success clears the flag, the next failure is logged again.
    ''' </summary>
    Private Sub logCallBackError(ByVal callBackType As String, ByVal msg As String)
        'If this callback type has not been logged before, log it.
        If Not callBackErrorsList.ContainsKey(callBackType) Then
            callBackErrorsList.Add(callBackType, callBackType)
            logDiagnostic(Nothing, "Remote callback error:" & callBackType & vbNewLine & msg, Nothing)
        End If
    End Sub
    ''' <summary>
    ''' Clears a type's failure flag and logs the recovery, but only when that type was flagged.
    ''' Successes with no earlier failure write nothing.
    ''' </summary>
    Private Sub removeCallBackError(ByVal callBackType As String)
        If callBackErrorsList.ContainsKey(callBackType) Then
            callBackErrorsList.Remove(callBackType)
            logDiagnostic(Nothing, "First successful remote callback:" & callBackType & " after failure.", Nothing)
        End If
    End Sub

#End Region


End Class
