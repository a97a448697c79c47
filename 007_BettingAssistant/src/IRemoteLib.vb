Namespace Global.IRemoteLib

    ''' <summary>
    ''' Prices of the tab at tabIndex have been updated.
    ''' </summary>
    Public Delegate Sub pricesUpdatedDeleg(tabIndex As Integer)
    ''' <summary>
    ''' A bet placed through placeBets has a result; one call per bet.
    ''' </summary>
    Public Delegate Sub betPlacedDeleg(betId As Long, selecId As Integer, avgPriceMatched As Double, sizeMatched As Double, resultCode As String, token As String, tabIndex As Integer)
    ''' <summary>
    ''' A background getBetStatus has finished; bets holds the records in getBetStatus's format.
    ''' </summary>
    Public Delegate Sub getBetStatusCompleteDeleg(bets As String)
    ''' <summary>
    ''' The bets of the tab at tabIndex have been updated.
    ''' </summary>
    Public Delegate Sub betsUpdatedDeleg(bets() As String, tabIndex As Integer, marketId As Integer, marketName As String, port As String)
    ''' <summary>
    ''' A background getMarketDepth has finished.
    ''' </summary>
    Public Delegate Sub getMarketDepthCompleteDeleg(marketDepth As String, resultCode As String)
    ''' <summary>
    ''' A background getAllTradedVolume has finished.
    ''' </summary>
    Public Delegate Sub getAllTradedVolumeCompleteDeleg(tradedVolume As String, resultCode As String)
    ''' <summary>
    ''' A soccer score of the market has changed.
    ''' </summary>
    Public Delegate Sub soccerScoresUpdatedDeleg(marketId As Integer, score As String, scorer As String, scorePeriod As Integer, scoreTime As Integer)

    ''' <summary>
    ''' The automation interface that RemoteLibRemoting serves over .NET remoting (IPC). Clients
    ''' register their callbacks through the WriteOnly properties and remove them again through the
    ''' matching remove... properties.
    ''' </summary>
    Public Interface IRemoteLib

        ''' <summary>
        ''' Each callback kind is a pair of WriteOnly properties, removal first and then
        ''' registration. A WriteOnly property cannot be read back, so a client must keep its own
        ''' reference to the delegate it registered and hand that same one to the remove property.
        ''' </summary>
        WriteOnly Property removePricesUpdatedCallBack As pricesUpdatedDeleg
        WriteOnly Property pricesUpdatedCallBack As pricesUpdatedDeleg
        WriteOnly Property removeBetPlacedCallBack As betPlacedDeleg
        ''' <summary>
        ''' betPlacedDeleg carries the same fields as one slot of MultiBetResults: bet id,
        ''' selection, average price and size matched, result code, the caller's token and tabIndex.
        ''' A client can therefore match each call to the bet and token it passed to placeBets.
        ''' </summary>
        WriteOnly Property betPlacedCallBack As betPlacedDeleg
        WriteOnly Property removeGetBetStatusCompleteCallBack As getBetStatusCompleteDeleg
        WriteOnly Property getBetStatusCompleteCallBack As getBetStatusCompleteDeleg
        WriteOnly Property removeBetsUpdatedCallBack As betsUpdatedDeleg
        WriteOnly Property betsUpdatedCallBack As betsUpdatedDeleg
        WriteOnly Property removeGetMarketDepthCompleteCallBack As getMarketDepthCompleteDeleg
        WriteOnly Property getMarketDepthCompleteCallBack As getMarketDepthCompleteDeleg
        WriteOnly Property removeGetAllTradedVolumeCompleteCallBack As getAllTradedVolumeCompleteDeleg
        WriteOnly Property getAllTradedVolumeCompleteCallBack As getAllTradedVolumeCompleteDeleg
        WriteOnly Property removeSoccerScoresUpdatedCallBack As soccerScoresUpdatedDeleg
        WriteOnly Property soccerScoresUpdatedCallBack As soccerScoresUpdatedDeleg
        ReadOnly Property baVersion As String
        Function getUserName(ip As String) As String
        ReadOnly Property userCurrency As String
        Function getSports(ip As String) As String()
        Function getEvents(eventId As Double, ip As String) As String()
        ''' <summary>
        ''' With waitForResult False, the outcome arrives later through
        ''' getAllTradedVolumeCompleteDeleg, which has its own result code; getMarketDepth below
        ''' works the same way with getMarketDepthCompleteDeleg.
        ''' </summary>
        Function getAllTradedVolume(ip As String, tabIndex As Integer, waitForResult As Boolean) As String
        Function getMarketDepth(ip As String, tabIndex As Integer, waitForResult As Boolean) As String
        Function addTabPage() As Integer
        Function deleteTabPage(ByVal tabIndex As Integer) As Integer
        Function openMarket(eventId As Integer, exchangeId As Integer, ip As String, tabIndex As Integer) As String
        Function layField(odds As Double, stake As Double, ip As String, tabIndex As Integer) As String()
        Function backField(odds As Double, stake As Double, ip As String, tabIndex As Integer) As String()
        Function ping() As Boolean
        ''' <summary>
        ''' selecId, betType, odds, stake, token and keepBetType are parallel arrays with one slot
        ''' per bet, the layout that MultiBetResults reports back. betType takes the text codes of
        ''' BetTypeEnum, "B" for back and "L" for lay. fillKillDelay is in seconds, like the delay
        ''' FillOrKill waits before cancelling what stays unmatched. keepBetType is a Byte per bet,
        ''' like FillOrUpdate's keepInPlay, where 1 gives in-play persistence.
        ''' </summary>
        Function placeBets(ByVal selecId() As Integer, ByVal betType() As String, ByVal odds() As Double, ByVal stake() As Double, ip As String, ByVal tabIndex As Integer, ByVal waitForResult As Boolean, ByVal token() As String, ByVal fillKillDelay As Double, keepBetType() As Byte) As String()
        ''' <summary>
        ''' These three take exactly the parameters of betsUpdatedDeleg, pricesUpdatedDeleg and
        ''' soccerScoresUpdatedDeleg, one for each of those callbacks.
        ''' </summary>
        Sub invokeBetsUpdated(bets() As String, tabIndex As Integer, marketId As Integer, marketName As String, port As String)
        Sub invokePricesUpdated(tabIndex As Integer)
        Sub invokeSoccerScoresUpdated(marketId As Integer, score As String, scorer As String, scorePeriod As Integer, scoreTime As Integer)
        ''' <summary>
        ''' Each of these five properties is indexed by tabIndex, so every tab page keeps its own
        ''' value, read and written separately from the others.
        ''' </summary>
        Property horseForm(ByVal tabIndex As Integer) As String
        Property prices(ByVal tabIndex As Integer) As String
        Property tpdData(ByVal tabIndex As Integer) As String
        Property bets(ByVal tabIndex As Integer) As String
        Property lastPriceUpdateTime(ByVal tabIndex As Integer) As DateTime
        ''' <summary>
        ''' Here the keep bet type is one Integer for a whole tab, whereas placeBets takes a Byte
        ''' for each bet.
        ''' </summary>
        Sub setKeepBetType(keepBetType As Integer, ip As String, tabIndex As Integer)
        Function getKeepBetType(tabIndex As Integer) As Integer
        Sub setRefreshRate(refRate As Double, ip As String, tabIndex As Integer)
        Function getExchangeRate() As Double
        Function getMarketId(ByVal tabIndex As Integer) As Integer
        Function getMarketName(tabIndex As Integer) As String
        Function getStartTime(tabIndex As Integer) As DateTime
        Function getCommissionRate(tabIndex As Integer) As Decimal
        Function getTabCount() As Integer
        Function getSelectionName(selecId As String, tabIndex As Integer) As String
        Function getRefreshRate(ip As String, tabIndex As Integer) As Double
        Function getInterfaceType(ByVal tabIndex As Integer) As Integer
        Sub setInterfaceType(tabIndex As Integer, interfaceType As Integer)
        ''' <summary>
        ''' The Excel triggers include the -F delay that starts a FillOrKill and the CLOSE trigger
        ''' that starts a FillOrUpdate with no bet, which places the closing bet itself.
        ''' </summary>
        Sub processExcelTriggers(ByVal workbookName As String, worksheetName As String)
        Function cancelAllBets(ip As String, tabIndex As Integer) As String
        Function cancelBet(ref As String, tabIndex As Integer, ip As String, eventid As Integer) As Double
        Function getBalance(exchangeId As Integer, ip As String) As String
        Function getBet(ip As String, ref As String, exchangeId As Integer) As String
        ''' <summary>
        ''' ref holds bet refs as text, although the exchange's bet ids are Long. With inBackground
        ''' True, the records come through getBetStatusCompleteDeleg in the same format this
        ''' function returns.
        ''' </summary>
        Function getBetStatus(ip As String, ref() As String, inBackground As Boolean) As String
        ''' <summary>
        ''' oldOdds/newOdds and oldStake/newStake mirror the oldPrice/newPrice and oldSize/newSize
        ''' pairs of UpdateBets, where an unchanged stake is sent with old and new equal.
        ''' </summary>
        Function updateBet(ip As String, ref As String, oldOdds As Double, oldStake As Double, newOdds As Double, newStake As Double, exchangeId As Integer) As String
        Function refreshMarkets(ip As String) As Boolean
        Function openNextQuickPickMarket(ip As String, tabIndex As Integer) As String
        Function openPreviousQuickPickMarket(ip As String, tabIndex As Integer) As String
        Function openFirstQuickPickMarket(ip As String, tabIndex As Integer) As String
        Function openLastQuickPickMarket(ip As String, tabIndex As Integer) As String
        Function setQuickPickAutoSelect(waitUntilAfterOff As Boolean, timeBeforeOff As Integer, ip As String, tabIndex As Integer) As String

    End Interface

End Namespace
