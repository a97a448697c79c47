' Contract for the controller that clients drive. init takes a port string and uses "8000" when
' none is given. Read-only properties report the open market, rates and user details. The
' functions open markets, place, change, cancel and query bets, and fetch prices, depth, volume
' and runner data. Tab pages and a quick pick list of markets are handled through tabIndex
' arguments.
Imports System.Runtime.InteropServices

Public Interface IBetfairAPI

    Sub init(Optional port As String = "8000")
    ReadOnly Property baVersion As String
    ReadOnly Property commissionRate As Double
    ReadOnly Property exchangeRate As Double

    Property tabIndex As Integer
    Property includeNonRunners As Boolean
    Property interfaceType As Integer
    Property keepBetType As Integer
    Property refreshRate As Double
    ReadOnly Property marketId As Integer
    ReadOnly Property startTime As Date
    ReadOnly Property marketName As String
    ReadOnly Property tabPageCount As Integer
    ReadOnly Property userCurrency As String

    Sub processExcelTriggers(workbookName As String, worksheetName As String)

    Function addMarketToQuickPick(marketId As Integer, tabIndex As Integer) As BetfairAPI.APIResult
    Function addTabPage() As Integer
    Function backField(odds As Double, stake As Double) As BetfairAPI.APIResult
    Function cancelAllBets() As BetfairAPI.APIResult
    ''' <summary>
    ''' When eventId is left out it is passed as 0, and the result comes back as a Double array
    ''' rather than an APIResult.
    ''' </summary>
    Function cancelBets(ref() As String, Optional eventId As Integer = 0) As Double()
    Function clearQuickPick(tabIndex As Integer) As BetfairAPI.APIResult
    Function deleteTabPage(tabIndex As Integer) As Integer
    ''' <summary>
    ''' waitForResult defaults to True here and in getBetStatus, getMarketDepth and placeBets, so
    ''' callers must pass False explicitly to change it.
    ''' </summary>
    Function getAllTradedVolume(Optional waitForResult As Boolean = True) As TradedVolumeSelection()
    Function getBalance() As Balance
    Function getBets() As Bet()
    ''' <summary>
    ''' ref is ByRef, so an implementation may replace the array the caller's variable points to.
    ''' </summary>
    Function getBetStatus(ByRef ref() As String, Optional waitForResult As Boolean = True) As Bet()
    ''' <summary>
    ''' Returns an Integer, while SelectionMetaData holds daysSinceLastRun as a String, so comparing
    ''' the two needs a conversion.
    ''' </summary>
    Function getDaysSinceLastRun(horse As String) As Integer
    Function getEvents(eventId As Double) As BfEvent()
    Function getHorseForm(horse As String) As String
    Function getMarketDepth(Optional waitForResult As Boolean = True) As MarketDepthSelection()
    Function getMarketDepthString() As String
    Function getMetaData(horse As String) As SelectionMetaData
    Function getPrices() As Price()
    ''' <summary>
    ''' Returns an Integer, while SelectionMetaData and TpdSelection hold saddleCloth as a String,
    ''' so moving between them needs a conversion.
    ''' </summary>
    Function getSaddleCloth(horse As String) As Integer
    Function getSports() As BfSport()
    Function getTpd() As TpdSelection()
    Function getUserName() As String
    Function layField(odds As Double, stake As Double) As BetfairAPI.APIResult
    Function loadQuickPickList(marketType As BetfairAPI.QuickPickMarketType, Optional clearExisting As Boolean = True) As BetfairAPI.APIResult
    Function openFirstQuickPickMarket() As BetfairAPI.APIResult
    Function openLastQuickPickMarket() As BetfairAPI.APIResult
    Function openMarket(eventId As Integer) As BetfairAPI.APIResult
    Function openNextQuickPickMarket() As BetfairAPI.APIResult
    Function openPreviousQuickPickMarket() As BetfairAPI.APIResult
    ''' <summary>
    ''' bets is ByRef like ref in getBetStatus, and the String array returned is a separate value
    ''' from it.
    ''' </summary>
    Function placeBets(ByRef bets() As Bet, Optional waitForResult As Boolean = True) As String()
    Function refreshMarkets() As BetfairAPI.APIResult
    Function setQuickPickAutoSelect(waitUntilAfterOff As Boolean, timeBeforeOff As Integer) As BetfairAPI.APIResult
    ''' <summary>
    ''' Takes both the old and the new odds and stake. In the returned UpdateBetResult, newRef and
    ''' resultCode start as empty strings and stakeCancelled as zero until they are set.
    ''' </summary>
    Function updateBet(ref As String, oldOdds As Double, oldStake As Double, newOdds As Double, newStake As Double) As UpdateBetResult
    Function updateBetPersistence(ref As String, betPersistence As Bet.KeepBetTypeEnum) As UpdateBetResult
    Sub greenUpAll()

End Interface
