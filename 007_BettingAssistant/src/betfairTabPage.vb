' Holds the state of a Windows Forms tab page derived from TabPage: its child controls, timers,
' market and runner data, Excel export switches and thread-synchronisation objects. Many controls
' are declared WithEvents, so handler methods can bind to them with Handles clauses, and
' reassigning such a field moves those bindings to the new instance. Two kinds of timer sit side
' by side. System.Windows.Forms.Timer fields raise Tick on the UI thread, while
' System.Threading.Timer fields call back on thread-pool threads, and the uiContext field holds a
' SynchronizationContext that can post work to a thread. Every array field is declared without
' bounds, so it is Nothing until assigned or ReDim'd, and indexing it earlier throws
' NullReferenceException.
Imports System.Threading

Partial Public Class betfairTabPage
    Inherits System.Windows.Forms.TabPage

    ''' <summary>
    ''' A private constant, so its value is fixed at compile time into every expression that reads
    ''' it.
    ''' </summary>
    Private Const betsGridSize = 58


    ''' <summary>
    ''' Two separate BetsManagerGrid fields, each declared WithEvents. A Handles clause names one
    ''' specific field, so a handler written for one grid does not run for the other unless it lists
    ''' both.
    ''' </summary>
    Private WithEvents betsManGrid As BetsManagerGrid
    Private WithEvents mainBetsManGrid As BetsManagerGrid
    Private WithEvents button1 As MyButton
    Private WithEvents backFieldButton As MyButton
    Private WithEvents PlaceDutchBetButton As MyButton
    Private WithEvents dutchBackRadio As MyRadioButton
    Private WithEvents dutchLayRadio As MyRadioButton
    ''' <summary>
    ''' This label is declared without WithEvents, so no Handles clause can name it, and any event
    ''' wiring for it has to go through AddHandler.
    ''' </summary>
    Private dutchWarningLabel As System.Windows.Forms.Label
    Private WithEvents cancelBetsButton As MyButton
    Private WithEvents cancelBetsButton1 As MyButton
    Private WithEvents cancelBetsButton2 As MyButton
    Private WithEvents testButton As System.Windows.Forms.Button
    ''' <summary>
    ''' The field is Public and WithEvents, so outside code can replace the list. When it does,
    ''' Handles-bound handlers in this class follow the new instance automatically, and the old
    ''' instance stops raising into them.
    ''' </summary>
    Public WithEvents quickPickList As MyListBox
    Private WithEvents verifyBetsCheckBox As MyCheckBox
    Private WithEvents tradingModeCheckBox As System.Windows.Forms.CheckBox
    Public label3 As System.Windows.Forms.Label
    Public WithEvents fullStreamCheckBox As MyCheckBox
    Public WithEvents overrideOddsCheckBox As MyCheckBox
    Public WithEvents overrideLayOddsCheckbox As MyCheckBox
    Public WithEvents keepInPlayCheckbox As MyCheckBox
    Public WithEvents spInPlayCheckBox As MyCheckBox
    Private WithEvents cancelAfterMatchCheckBox As MyCheckBox
    Public WithEvents refreshRate As CustomNumericUpDown
    Public betsManagerMasterPanel As System.Windows.Forms.Panel
    Public masterBottomPanel As System.Windows.Forms.Panel
    Private WithEvents masterTopPanel As CollapsibleGroupBox
    Private WithEvents masterTopLeftPanel As System.Windows.Forms.Panel
    Public WithEvents masterTopRightPanel As BettingOptionsTabControl
    Private WithEvents mainFillPanel As CollapsibleGroupBox
    Public mainTopPanel As System.Windows.Forms.Panel
    Public betsTopPanel As System.Windows.Forms.Panel
    Public betsBottomPanel As System.Windows.Forms.Panel
    Private optionsPanel As System.Windows.Forms.Panel
    Private fieldBetOptionsPanel As System.Windows.Forms.Panel
    Private tickOffsetOptionsPanel As System.Windows.Forms.Panel
    Private stopLossPanel As System.Windows.Forms.Panel
    Private offsetRequestOptionsPanel As System.Windows.Forms.Panel
    Private altLevelProfitOptionsPanel As System.Windows.Forms.Panel
    Private fillOrKillOptionsPanel As System.Windows.Forms.Panel
    Private dutchOptionsPanel As System.Windows.Forms.Panel
    Public stopLossOptionsPanel As StopLossOptionsPanel
    ''' <summary>
    ''' Public Boolean flags start as False on construction. As plain fields rather than properties,
    ''' writes to them raise no event and take no lock, so a write on one thread and a read on
    ''' another carry no ordering guarantee by themselves.
    ''' </summary>
    Public RefreshRateChanged As Boolean
    ''' <summary>
    ''' String fields start as Nothing, not as an empty string, so calling an instance method such
    ''' as Length on them before assignment throws NullReferenceException.
    ''' </summary>
    Public currentMarket As String
    Public currentMarketId As String
    Public currentMarketType As String
    Public marketSuspended As Boolean
    Public suspendPlayed As Boolean
    Public marketChanged As Boolean
    Private marketInPlay_ As Boolean
    ''' <summary>
    ''' The context menu is WithEvents, but the MenuItem objects held in mnuItems are array elements
    ''' and cannot be WithEvents. Their Click events can only be wired with AddHandler.
    ''' </summary>
    Private WithEvents ctxMenu As System.Windows.Forms.ContextMenu
    Private mnuItems() As System.Windows.Forms.MenuItem
    Private WithEvents closeMenuItem As MyMenuItem
    ''' <summary>
    ''' Of the three DataTables, only BetsManData is WithEvents, so only its row and column change
    ''' events can be caught with Handles clauses. BetsData and sortedBets need AddHandler for that.
    ''' </summary>
    Public BetsData As System.Data.DataTable
    Public WithEvents BetsManData As System.Data.DataTable
    Private sortedBets As System.Data.DataTable
    Private WithEvents stakeInput As MyTextBox
    Private WithEvents oddsInput As MyTextBox
    Private WithEvents backOddsInput As MyTextBox
    Private WithEvents dutchProfitInput As MyTextBox
    Public refreshURL As String
    Private currentSelectionCount As Integer
    ''' <summary>
    ''' Forms timers raise Tick through the message loop on the UI thread. A Tick handler may touch
    ''' controls directly, but a slow handler delays painting and postpones later ticks instead of
    ''' overlapping them.
    ''' </summary>
    Private WithEvents refreshTimer As System.Windows.Forms.Timer
    Private WithEvents refreshSilksTimer As System.Windows.Forms.Timer
    Private WithEvents selectMarketTimer As System.Windows.Forms.Timer
    ''' <summary>
    ''' Unlike the Forms timers, a System.Threading.Timer runs its callback on a thread-pool thread.
    ''' Controls must not be touched directly from it, and a callback that runs longer than the
    ''' period can overlap the next one. Dispose stops further callbacks.
    ''' </summary>
    Public timeBeforeOffCheckTimer As System.Threading.Timer
    ''' <summary>
    ''' An untyped ArrayList, so items come back as Object and need a cast. It offers no thread
    ''' safety for concurrent writers.
    ''' </summary>
    Public autoSelectQueue As ArrayList
    ''' <summary>
    ''' A Stopwatch accumulates Elapsed across Start and Stop pairs until Reset or Restart is
    ''' called. Reading it after a Stop without a Reset therefore includes earlier runs.
    ''' </summary>
    Public actualRefreshStopWatch As Stopwatch
    ''' <summary>
    ''' Date fields default to Date.MinValue. Subtracting one from Now before assignment gives a
    ''' very large TimeSpan rather than an error, which can pass a "long enough ago" check by
    ''' accident.
    ''' </summary>
    Public timeEnd As Date
    Public WithEvents totalMatchedLabel As System.Windows.Forms.Label
    Private layAt1000Enabled As Boolean
    Public eventStart As Date
    ''' <summary>
    ''' Decimal keeps money amounts exact in base ten. For example, 0.1 + 0.2 compares equal to 0.3,
    ''' which Double arithmetic does not guarantee.
    ''' </summary>
    Private totalMatched As Decimal
    Private totalMatched2 As Decimal
    Private totalMatched3 As Decimal
    Public timeFromStart As String
    Private prevCol As Integer
    Public prevRow As Integer
    Public xlLinkActive As Boolean
    Public xlLinkActive1 As Boolean
    Private showPlaceMarketSelected_ As Boolean
    Public placeMarketId As String
    Public placeMarketRefreshUrl As String
    Public layFavouritePlace As Boolean
    Public layFavouriteStake As Decimal
    ''' <summary>
    ''' Byte holds only 0 to 255. With VB's default integer overflow checking, storing 256 or a
    ''' negative value throws OverflowException.
    ''' </summary>
    Public favourite As Byte
    Public excelSheet As String
    Public excelWorkBook As String
    Public excelCell As String
    Public customExcelRow As Integer
    Public tbExcelSheet As String
    Public resultsSheet As String
    Public logResults As Boolean
    Public excelFileName As String
    Public excelLogMyBets As Boolean
    Public excelUpdateTriggerAppendsN As Boolean
    Public excelIncludePreSettled As Boolean
    Public excelExportQuickPick As Boolean
    Public excelIncludeNameInResults As Boolean
    Public includeSPInExcel As Boolean
    Public includeRaceCardNrInExcel As Boolean
    Public includeFormInExcel As Boolean
    Public includeDaysSinceLastRunInExcel As Boolean
    Public includeJockeyInExcel As Boolean
    Public includeTrainerInExcel As Boolean
    Public includeAgeWeightInExcel As Boolean
    Public includeJockeyClaimInExcel As Boolean
    Public includeWearingInExcel As Boolean
    Public includeStallDrawInExcel As Boolean
    Public includeOffsetMatchedFlagInExcel As Boolean
    Public includeOffsetBetRefsInExcel As Boolean
    Public includeOwnerInExcel As Boolean
    Public includeBredInExcel As Boolean
    Public includeDamInExcel As Boolean
    Public includeSireInExcel As Boolean
    Public includeDamSireInExcel As Boolean
    Public includeColourSexInExcel As Boolean
    Public includeOfficialRatingInExcel As Boolean
    Public includeForecastPriceInExcel As Boolean
    Public includeAvgLastMatchedPriceInExcel As Boolean
    Public includeDogMFInExcel As Boolean
    Public includeSelecIdInExcel As Boolean
    Public includeSilksURLInExcel As Boolean
    Public includeSilksDescInExcel As Boolean
    Public includeLevelProfitInExcel As Boolean
    Public includeTennisScoresInExcel As Boolean
    Public includeRaceStatusInExcel As Boolean
    Public includeResultInExcel As Boolean
    Public includeGoingInExcel As Boolean
    Public includeTPDInExcel As Boolean
    Public excelBelowMinBetBatchSize As Integer
    Public excelUpdateBatchSize As Integer
    Public excelProcessFullStreamTriggers As Boolean
    Public excelUpdateBalanceOnTrigger As Boolean
    Public layFront3Active As Boolean
    Public layFront3StopLossActive As Boolean
    Public enableTriggeredBetting As Boolean
    Public excelPlacePandL As Boolean
    Public excelWinPandL As Boolean

    Private front3 As DataTable
    Private marketInfoDisplayed As Boolean
    Private marketsTree As TreeNode
    Public autoSelectMarkets As Boolean
    Public selectMarketOffset As Decimal
    Public clearTriggerClearsOdds As Boolean
    Public autoSelectClearsTriggers As Boolean
    Public manualSelectClearsTriggers As Boolean
    Public excelAutoSelectFirstMarket As Boolean
    Public hideSelecPrice As Decimal
    Public clearTriggers As Boolean
    Public refreshPricesObj As RefreshPrices
    Public refreshRaceDetailsObj As UpdateRaceDetails
    Private refreshOCPricesObj As RefreshOCPrices
    ''' <summary>
    ''' Of the refresh helper objects declared here, only refreshBetsObj is WithEvents, so it is the
    ''' only one whose events can be bound with Handles clauses.
    ''' </summary>
    Public WithEvents refreshBetsObj As RefreshBets
    Public refreshSilksObj As RefreshSilks
    Public repaintSelection As Boolean
    Private picCol As pictureColumn
    Private areSilks As Boolean
    Private tradeSelection() As String
    Private tradeStatus() As String
    Private tradeReqStake() As String
    ''' <summary>
    ''' An array of DataColumn, the same type DataTable.PrimaryKey accepts. It stays Nothing until
    ''' assigned.
    ''' </summary>
    Private betsDataKey() As DataColumn
    Private bfGetMarketResp As GetMarketResp
    Public marketDetails As Market
    Public placeMarketDetails As Market
    Public asianMarket As Boolean
    Public rangeMarket As Boolean
    Public binaryMarket As Boolean
    Public lineMarket As Boolean
    ''' <summary>
    ''' These bounds and the interval are Decimal, so stepping from the minimum by the interval
    ''' lands exactly on decimal values. For example, 0.5 + 0.5 + 0.5 gives 1.5 with no drift.
    ''' </summary>
    Public lineMarketMinUnit As Decimal
    Public lineMarketMaxUnit As Decimal
    Public lineMarketInterval As Decimal
    Public lineMarketUnit As String
    Private WithEvents pricesHeaderPanel As System.Windows.Forms.Panel
    Private WithEvents quickPickPanel As MyGroupBox
    Private quickPickScrollablePanel As CustomScrollablePanel
    Private WithEvents pricesHeaderRightPanel As System.Windows.Forms.Panel
    Private WithEvents pricesPanel As System.Windows.Forms.ToolStripContainer
    Private WithEvents toolStrp As System.Windows.Forms.ToolStrip
    Private WithEvents myBetsToolStripButton As System.Windows.Forms.ToolStripButton
    Private WithEvents myBetsOptionsToolStripButton As System.Windows.Forms.ToolStripButton
    Private x As Integer
    Public ausMarket As Boolean
    Public mirrorSessionToken() As String
    Public ukHorseRacing As Boolean
    Public horseRacing As Boolean
    Public greyhoundRacing As Boolean
    Public golf As Boolean
    Private marketBaseRate As Decimal


    Private rightPanel As System.Windows.Forms.Panel
    Private selectMarketTopPanel As System.Windows.Forms.Panel
    Private selectMarketBottomPanel As System.Windows.Forms.Panel
    Public selectMarketBottomPanel1 As System.Windows.Forms.Panel
    Public selectMarketBottomPanel3 As System.Windows.Forms.Panel
    Private profitUpdating As Boolean
    Private doProfitRefresh As Boolean
    Public canGreenUp As Boolean
    Public waitUntilAfterScheduledOff As Boolean
    Public waitUntilAfterActualOff As Boolean
    Public commissionRate_ As Decimal
    Public nodeFound As Boolean
    ''' <summary>
    ''' These eventTreeNode references start as Nothing. Reading any member through them before a
    ''' node is stored throws NullReferenceException.
    ''' </summary>
    Public foundNode As eventTreeNode
    Public mainNode As eventTreeNode
    Public custom1Active As Boolean
    Public custom1Stake As Decimal
    Public custom1Odds As Decimal
    Public custom1FieldLayed As Boolean
    ''' <summary>
    ''' A VB Collection uses indices starting at 1, and adding a key that is already present throws
    ''' ArgumentException. Check duplicate keys with Contains before Add.
    ''' </summary>
    Public recordedBetRefs As Collection
    Public betfairInterfaceType As Byte
    Public AutoBets As ArrayList
    ''' <summary>
    ''' The ladder arrays hold one control or value per slot. ReDim without Preserve replaces an
    ''' array with a fresh one whose elements are all Nothing, False or 0, discarding every earlier
    ''' reference held in it.
    ''' </summary>
    Private ladderRunnerName() As LadderRunnerLabel
    ''' <summary>
    ''' A Hashtable returns Nothing for a missing key instead of throwing. Add throws on a duplicate
    ''' key while the indexer overwrites it. CInt of a missing entry yields 0, which cannot be told
    ''' apart from a stored 0.
    ''' </summary>
    Public runnerSelecIdOrder As Hashtable
    Public ladderRunnerUpdated() As Boolean
    Private ladderRunnerSilks() As PictureBox
    Public ladderRunnerProfit() As LadderRunnerProfitLabel
    Public ladderRunnerBackOdds() As Label
    Public ladderRunnerLayOdds() As Label
    Public ladderRunnerLastMatched() As Label
    Private ladderRunnerTotalMatched() As Label
    Private ladderRunnerChart() As PictureBox
    Private ladderRunnerStopLoss() As Label
    Public showBalanceInExcel As Boolean
    Public totalWalletBalanceInExcel As Boolean
    Private currentSelecName As String
    Public excelApplyTickOffset As Boolean
    ''' <summary>
    ''' The mb_ arrays are independent, unsized arrays with an Integer counter beside them. The
    ''' declarations do not tie their lengths together, so code that indexes one array by another's
    ''' bound or by mb_length must keep them sized in step.
    ''' </summary>
    Private mb_market() As String
    Private mb_subMarket() As String
    Private mb_selec() As String
    Private mb_selecName() As String
    Private mb_betType() As String
    Private mb_Odds() As String
    Private mb_Stake() As String
    Private mb_length As Integer
    Private mb_TickOffsetOriginRef() As String
    ''' <summary>
    ''' A Byte array, so each element is limited to 0 to 255, and ReDim fills new slots with 0.
    ''' </summary>
    Private mb_keepBetType() As Byte
    Private mb_betDescription() As String
    Private mb_allowInPlay() As Boolean
    Public activityLog As Collection
    Private hilitedLabels As Collection
    Private betsDataRowsCount As Integer
    ''' <summary>
    ''' A Byte counter. Incrementing it from 255 throws OverflowException under default checking, so
    ''' a count that can keep rising needs a cap or a reset.
    ''' </summary>
    Private compareProfitErrorCount As Byte
    Private lastActionSendError As Boolean
    Private ladderRaceStatusLabel As System.Windows.Forms.Label
    Public xl As Excel
    Private ladderBackPercLabel As System.Windows.Forms.Label
    Private ladderLayPercLabel As System.Windows.Forms.Label
    Public savedTickOffset As Integer
    Public numberOfWinners As Byte
    Public numberOfWinnersPlaceMarket As Byte
    Public countDownLabel As System.Windows.Forms.Label
    Public flashCountDown As Boolean
    ''' <summary>
    ''' Public arrays of buttons. Because array elements cannot be WithEvents, their clicks can only
    ''' be wired with AddHandler.
    ''' </summary>
    Public stdPresetBackStake() As MyButton
    Public stdPresetLayStake() As MyButton
    Private betsManagerPanel As BetsManager
    Private mainBetsManagerPanel As System.Windows.Forms.Panel
    ''' <summary>
    ''' Typed as this same class, so one tab page can refer to another. It is Nothing when unset.
    ''' </summary>
    Public parentTabPage As betfairTabPage
    Public layoutRow As Integer
    Public selectedLayoutRow As Integer
    Public mainCouponMarketId As String
    ''' <summary>
    ''' These runner detail arrays are Public and unsized. After a ReDim, the Integer ones
    ''' (daysSinceLastRun, jockeyClaim, stallDraw) read as 0 in unfilled slots, while the String
    ''' ones read as Nothing.
    ''' </summary>
    Public silksDesc() As String
    Public horseForm() As String
    Public horsePastForm() As String
    Public daysSinceLastRun() As Integer
    Public trainer() As String
    Public jockey() As String
    Public silksURL() As String
    Public ageWeight() As String
    Public jockeyClaim() As Integer
    Public wearing() As String
    Public stallDraw() As Integer
    Public raceCardNo() As String
    Public owner() As String
    Public bred() As String
    Public dam() As String
    Public sire() As String
    Public damSire() As String
    Public colourSex() As String
    Public officialRating() As String
    Public forecastPrice() As String
    Public matchedWeights() As matchedWeight
    Public layToBackMatchedOdds() As Decimal
    ''' <summary>
    ''' Decimal dividend arrays and Byte status arrays. A status element can only hold 0 to 255.
    ''' </summary>
    Public toteDividend() As Decimal
    Public toteDividendStatus() As Byte
    Public toteDividendStatus2() As Byte
    Public toteDividend1() As Decimal
    Public toteDividend2() As Decimal
    Private marketClosed_ As Boolean
    Public pendingMarketId As String
    Public lastMarketIdRefreshed As String
    Private marketOptionsSaved() As marketOptions
    Public currentMarketNode As eventTreeNode
    Public mainCouponMarketNode As eventTreeNode
    Public addingMarkets As Boolean
    Public showRaceCardNrsInExcel As Boolean
    Public refreshBetsActive As Boolean
    Private lastBetsUpdateLabel As System.Windows.Forms.Label
    Private layEvensSystemActivated As Boolean
    ''' <summary>
    ''' Long gives a 64-bit range, enough for tick or millisecond counts that would overflow an
    ''' Integer after about 24.8 days of milliseconds.
    ''' </summary>
    Private lastRefreshTime As Long
    Private laddersContainer As MySplitContainer
    Private betsManagerTop As Integer
    Public whatIf As Boolean
    ''' <summary>
    ''' Decimal arrays, so after a ReDim every slot reads 0 until written.
    ''' </summary>
    Public futurePosition() As Decimal
    Public futureIfWin() As Decimal
    Public futureIfLose() As Decimal
    Public horseNotesFlag() As Boolean
    Public horseNotesText() As String
    Public sortedOdds As ArrayList
    Public sortedDividends As ArrayList
    Public sortedDividends2 As ArrayList
    Public sortedDividendsPlace As ArrayList
    Public sortedDividendsPlace2 As ArrayList
    Public suspendedWhileNotVisible As Boolean
    Public matchedWhileNotVisible As Boolean
    Public layFavSystemActive As Boolean
    Public layFavSystemLayed As Boolean
    Public layFavSystemStake As Decimal
    Public layFavSystemLiab As Decimal
    Public layFavSystemSecs As Integer
    Public layFavSystemRandom As Boolean
    Public layFavSystemRandomMaxOdds As Decimal
    Public secondsUntilStart As Long
    Public secondsUntilStartOffsetted As Long
    Public numberOfRunners As Integer
    ''' <summary>
    ''' A single Random kept in a field. Random is not safe for concurrent calls from several
    ''' threads, which can corrupt its internal state, so it should be used from one thread at a
    ''' time.
    ''' </summary>
    Private randomClass As Random


    Private pricesImageWidth As Integer
    Public leftArrow As Image
    Public rightArrow As Image
    ''' <summary>
    ''' Parallel Integer and String arrays of column positions and sizes. They start as Nothing, and
    ''' after ReDim each Integer slot is 0.
    ''' </summary>
    Public priceColX() As Integer
    Public priceColName() As String
    Public priceColY() As Integer
    Public priceColWidth() As Integer
    Public priceColHeight() As Integer
    Public gridProfit() As Decimal
    Public gridLiability() As Decimal
    Public gridNrWinners() As Byte
    Public gridUnmatched() As Boolean
    Public gridSaveBackStake() As String
    Public gridSaveLayStake() As String
    Private gridToLadderSaveBackStake() As String
    Private gridToLadderSaveLayStake() As String
    Private gridHiddenRow() As Boolean
    Public gridLastTradedPrice() As Decimal
    Public gridLastTradedIncrease() As Boolean
    Public headerHeight As Integer
    Public hilitedPriceCol As Integer
    Public hilitedPriceRow As Integer
    Public isFirstTab As Boolean
    Public retainThisTab As Boolean
    Private lastCellName As String
    Public dutchProfit As Boolean
    Public dutchTicked As Boolean
    Public dutchPL() As Decimal
    Public dutchHedge() As Boolean
    Public dutchOK As Boolean
    ''' <summary>
    ''' A Byte, so any value assigned here must lie within 0 to 255.
    ''' </summary>
    Public gridScale As Byte
    Public excelTriggerNextMarket As Boolean
    Public excelTriggerPrevMarket As Boolean
    Public excelTriggerFirstMarket As Boolean
    Public excelTriggerReloadMarket As Boolean
    ''' <summary>
    ''' excelTriggerMarketNr and excelTriggerMarketId are Integer, while currentMarketId is a
    ''' String. Comparing an id field of one kind with the other needs an explicit conversion.
    ''' </summary>
    Public excelTriggerMarketNr As Integer
    Public excelTriggerMarketId As Integer
    Public marketLoading As Boolean
    Private dutchBetPlaced As Boolean
    Public inPlayDelay As String
    Public bspMarket As Boolean
    Public IPMarket As Boolean
    Public keepBetMarket As Boolean

    ''' <summary>
    ''' These stop-loss controls are not WithEvents, so their events can only be handled through
    ''' AddHandler.
    ''' </summary>
    Private stopLossSelection As System.Windows.Forms.ComboBox
    Private stopLossPrice As System.Windows.Forms.ComboBox
    Private stopLossBetTypeLabel As System.Windows.Forms.Label
    Private stopLossStake As MyTextBox
    Private lastWavPlayedTime As Date

    Public venueCount As Integer
    Public uniqueId As Integer

    Private stopLBets As StopLossBets
    Public stopLBetsForm As StopLossBetsForm

    Public excelMarketClosedLogged As Boolean
    Public nonRunners As String

    Public betsManagerDisplayed As Boolean

    Public unmatchedBetPayoutMode As Boolean
    Public newBetPayoutMode As Boolean

    Public unmatchedBetTargetMode As Boolean
    Public newBetTargetMode As Boolean

    Public updateMyBetsFailed As Boolean

    Private refreshRateChangedAutomatically As Boolean
    Private prevTickOffsetDelay As Decimal

    Public closedMarketRefreshed As Boolean
    Public closedMarketRequestUpdated As Boolean
    Public priceHistory() As ChartArrayList
    Public priceHistory1() As ChartArrayList
    Private newPriceHistory As Boolean
    Private pricesGridColDrag As String
    Private pricesGridColResize As String
    Private pricesGridColResizeX As Integer
    ''' <summary>
    ''' A Thread object can be started only once. A second Start on the same instance throws
    ''' ThreadStateException, so a new Thread must be assigned to run the work again.
    ''' </summary>
    Private autoBetsThr As Thread
    Public excelSync As Object
    Public firstRecordedTime As Date
    Public lastRecordedTime As Date
    Public binaryMarketName As String
    Public betsManagerScrollToTop As Boolean
    Public marketIsSettled As Boolean

    Private label2 As System.Windows.Forms.Label
    Private label5 As System.Windows.Forms.Label

    Public overrideLayLabel As System.Windows.Forms.Label
    Public overrideBackLabel As System.Windows.Forms.Label


    Private sortOrderLabel As System.Windows.Forms.Label
    Private gridColCount As Integer
    Public reuseTabIndex As Integer

    Public notesIcon As System.Drawing.Image

    Private WithEvents altLevelProfitOffsetOpposing As MyCheckBox
    Private WithEvents offsetRequestRightClickCB As MyCheckBox
    Private WithEvents altLevelProfitVisible As MyCheckBox

    Public greyHoundSystem As GreyhoundSystemStruc
    Public loadExcelLogRefs As Boolean

    Public layFieldWhenLayMatchedStake() As Decimal
    Public layFieldWhenLayMatchedOdds() As Decimal

    Public laySelecWhenBackMatchedStake() As Decimal
    Public laySelecWhenBackMatchedOdds() As Decimal

    Private countDownWAVPlayed As Boolean
    Private WithEvents calcTicksAsPercCB As MyCheckBox
    Public WithEvents keepTickOffsetInPlayCB As MyCheckBox
    Public WithEvents keepTickOffsetSPCB As MyCheckBox
    Private WithEvents dontWaitOffsetMatchCB As System.Windows.Forms.CheckBox
    Public excelLogTable As DataTable

    Private predictedRaceTime As Integer
    ''' <summary>
    ''' A ProgressBar throws ArgumentOutOfRangeException if Value is set outside Minimum to Maximum,
    ''' so computed progress has to be clamped first.
    ''' </summary>
    Private raceProgBar As System.Windows.Forms.ProgressBar
    Private raceInPlayStartTime As Date

    Private WithEvents centreAllLaddersButton As MyButton
    Private WithEvents centreAllLaddersAtButton As MyButton
    Private WithEvents popupLadderButton As MyButton
    Private WithEvents ladderXMButton As MyButton

    Public bfWeb As BetfairWeb

    Private eventsAdded As Boolean

    Private reuseTab As Integer
    Public nonRunnerCount As Integer

    Private WithEvents fieldBetEnableTickOffset As MyCheckBox
    Private WithEvents fieldBetEnableStopLoss As MyCheckBox
    Private WithEvents fieldBetEnableFillOrKill As MyCheckBox
    Private WithEvents fieldBetApplyToAllMarkets As System.Windows.Forms.CheckBox

    Public thisTabIndex As Integer

    Public lastRefreshTick As Date
    Public refreshAdjusting As Integer
    Private lastBetsRefresh As Date

    Public currentRefreshRate As Decimal
    Public logRefreshCount As Integer

    Public marketChanging As Boolean
    Private WithEvents marketSearchButton As MyButton
    Private WithEvents marketFavsButton As MyButton
    Private stopWatch As Stopwatch

    Public lastQuickPickMarket As Boolean
    Public firstQuickPickMarket As Boolean
    ''' <summary>
    ''' An AutoResetEvent releases one waiting thread per Set and then clears itself. If no thread
    ''' is waiting, it stays signalled until the next Wait passes through.
    ''' </summary>
    Public marketLoadedFlag As AutoResetEvent

    Private unmatchedOdds As Hashtable
    Public bf As BetfairAPI
    Public bf1 As BetfairAPI

    Private prevTotalMatched As Decimal
    Private retryMarketNode As eventTreeNode

    Private WithEvents closeAllButton As MyButton
    Private WithEvents altCloseAllButton As MyButton
    Private WithEvents autoCashoutButton As MyButton
    Public autoCloseCountDown As Label
    ''' <summary>
    ''' A second System.Threading.Timer. Its callback also runs on a pool thread, so any update to
    ''' autoCloseCountDown from it has to be marshalled to the UI thread.
    ''' </summary>
    Public autoCloseTimer As Threading.Timer
    Public autoCloseTime As Date
    ''' <summary>
    ''' A PictureBox declared WithEvents, so its Click can be handled with a Handles clause just
    ''' like a button's.
    ''' </summary>
    Private WithEvents autoCloseCancelButton As PictureBox
    Private closeAllToolTip As ToolTip
    Private WithEvents manualRefreshIcon As PictureBox

    Public backBookPerc As Decimal
    Public layBookPerc As Decimal

    Private last_clearCoupon As Boolean
    Private last_autoSelected As Boolean
    Private last_switchInterfaceOnCoupon As Boolean
    Public endAutoBetsProcessing As Boolean

    Public refreshLog As ArrayList
    Public excelActivityLog As ArrayList

    Public racingPostInfo As GreyhoundInfo

    Private separateTabs_ As Boolean
    Private altMarket_ As Integer

    Public lastBetsRefreshMarketId As Integer

#Region "Custom Events"

    ''' <summary>
    ''' Raising any of these events with RaiseEvent does nothing when no handler is attached.
    ''' Handlers run synchronously on the raising thread, so an event raised from a worker thread
    ''' reaches UI handlers on that worker thread.
    ''' </summary>
    Public Event ladderRunnerSelected As ladderRunnerSelectedEventHandler
    Public Event silksUpdated As silksUpdatedEventHandler
    Public Event updateLadderBetsReq As updateLadderBetsReqEventHandler
    Public Event ladderProfitUpdated As ladderProfitUpdatedEventHandler
    Public Event countDownUpdated As countDownUpdatedEventHandler
    Public Event refreshChanged As refreshChangedEventHandler

    Public Event tabClosing As tabClosingEventHandler
    Public Event removingFromCoupon As removingFromCouponEventHandler
    Public Event priceHistoryCleared As priceHistoryClearedEventHandler

#End Region

    Private hilitedLadderRunners() As Integer
    Public laddersBeingCreated As Boolean
    Private ladderPopupInstances_ As Integer
    Public popUpCharts As ArrayList
    Private quickPickSorting As Boolean
    Private WithEvents throttleUpDown As NumericUpDown

    Private addMarketsTab As betfairTabPage
    Private excelUpdatingQuickPick As Boolean


    Private ignoreSortOrderChange As Boolean

    Public marketPath As String


    Private excelRefreshQuickPickOption As String
    Public isCrossMatched As Boolean

    Public autoRefresh As Boolean
    Private abortFieldBetPlacement As Boolean
    Private fieldBetPlacementInProgress As Boolean

    Public Event cancelUnmatchedInProgress As cancelUnmatchedInProgressEventHandler

    Public Event stopLossCancelled As stopLossCancelledEventHandler


    Private testCount As Integer
    Public clonedTabFirstRefresh As Boolean

    Public stopLossCount As Integer
    Private prevMarketInPlay As Boolean
    Public priceRefreshResponseTimes As ResponseTimesData
    Public Event inPlayStatusChanged As inPlayStatusChangedEventHandler
    Public Event betsManagerResized As betsManagerResizedEventHandler
    Public priceMoves As Collection
    Private tabColor_ As Integer

    Public zTradedVols As Collection

    Public refreshBetsStartTime As DateTime
    ''' <summary>
    ''' A ManualResetEvent stays signalled after Set and lets every waiter through until Reset is
    ''' called, unlike the AutoResetEvent above, which admits one waiter and clears itself.
    ''' </summary>
    Public loadCouponWait As Threading.ManualResetEvent
    Public marketLoadBackgroundWait As Threading.ManualResetEvent
    Public loadCouponProgFrm As Progress
    Private mainTopPanelHeightSaved As Integer
    Public gridStakesBeingPopulated As Boolean
    Private layToBackPrices As Hashtable
    Private WithEvents filterUnmatchedBetsManager As MyCheckBox
    Private lastLayToBackBetIds() As String
    Private lastLayToBackSelecId As String
    Private beingCreated As Boolean
    Private toteDividends As RefreshToteDividend
    Private afterScheduledStart As Boolean
    Public selecIdNames As Hashtable

    Public hasSilks As Boolean
    Public marketVersion As Decimal

    Private selectMarketAbortCount As Integer


    Public customColGreenUpBets As Hashtable
    Public closing As Boolean

    Private testExport As Boolean
    Private delayedDataMessageDisplayed As Boolean
    Public Event centreAllLaddersHotKeyPressed As centreAllLaddersHotKeyPressedEventHandler
    Public Event sortLaddersHotKeyPressed As sortLaddersHotKeyPressedEventHandler
    Public Event suspendReasonUpdated As suspendReasonUpdatedEventHandler

    Private testBusy As Boolean

    Public excelStartUpdateTime As Date
    Public excelUpdateStatus As Integer
    Public fullExcelStartUpdateTime As Date

    ''' <summary>
    ''' The WebView2 control's CoreWebView2 property is null until initialisation completes, for
    ''' example after EnsureCoreWebView2Async. Members reached through it must wait for that.
    ''' </summary>
    Private WithEvents webView2 As Microsoft.Web.WebView2.WinForms.WebView2
    Public couponIsLoading As Boolean

    Public raceStatus As String
    Public raceStatusAvailable As Boolean

    Public TabControl2 As System.Windows.Forms.TabControl

    Private closeTbsExcelLinks As ArrayList

    Private WithEvents fullStreamRefreshTimer As System.Windows.Forms.Timer
    Public fullStreamRefreshReq As Boolean
    Public soundNotificationsEnabled As Boolean
    Public fullStreamingEnabled As Boolean
    Private initialSort As Boolean


    Public hideSelectionKeyDown As Boolean
    Public overrideOddsGroupBox As System.Windows.Forms.GroupBox

    Public historicMarket As Boolean
    Public historicMarketClearTV As Boolean
    Public historicTickTime As DateTime
    Public historicReplaySpeed As Decimal
    Public historicRefreshOK As Boolean
    Private historicClosedTickTime As DateTime

    ''' <summary>
    ''' A SynchronizationContext captured on the UI thread lets worker code run a delegate there
    ''' with Post, which returns at once, or Send, which blocks until it finishes. The field is
    ''' Nothing until assigned.
    ''' </summary>
    Public uiContext As Threading.SynchronizationContext


    Public pricesUpdateComplete As Threading.ManualResetEvent

    Private tpdConnected_ As Boolean
    Public tpdMarketId As String
    Public tpdSupported As Boolean
    Public lastPricesStr As String
    Public lastTradedVolStr As String

    Public reloadSameMarketId As Boolean

    Public marketPricesDecomp As DecompressedMarketPrices

    Private cashoutAvailable_ As Boolean
    Private autoCashoutLevel_ As Decimal
    Public highestProfit As Decimal

    Public marketProfitAndLoss() As RefreshBets.ProfitAndLoss

    Private suspendReason_ As String

    ''' <summary>
    ''' WM_SETREDRAW turns redrawing of a window off when wParam is 0 and back on when it is
    ''' nonzero. While it is off the window does not repaint, so it must be switched back on and
    ''' invalidated to show changes.
    ''' </summary>
    Private Const WM_SETREDRAW As Integer = 11

    ''' <summary>
    ''' Declare Auto lets the runtime choose the ANSI or Unicode entry point. SendMessage is
    ''' synchronous and returns only after the target window handles the message, so it waits if
    ''' that window's thread is blocked.
    ''' </summary>
    Private Declare Auto Function SendMessage Lib "user32.dll" (ByVal hWnd As IntPtr, ByVal wMsg As Integer, ByVal wParam As Integer, ByVal lParam As Integer) As Integer

    Private pricesStreamrefreshInProgress As Boolean
    Private lastExcelUpdateTime As Date

    ''' <summary>
    ''' WindowFromPoint returns the handle of the window under a screen point, or IntPtr.Zero when
    ''' there is none. The point is passed by value, so POINTSTRUC's field layout must match the
    ''' native POINT structure.
    ''' </summary>
    Private Declare Function WindowFromPoint Lib "user32.dll" (ByVal pt As POINTSTRUC) As IntPtr


    ''' <summary>
    ''' Color is a structure, so these fields hold copies of the saved colours. They read as
    ''' Color.Empty until assigned, and restoring Color.Empty to a control's BackColor makes it use
    ''' its default colour.
    ''' </summary>
    Private raceStatusLabelBackColorSave As Color
    Private raceStatusLabelForeColorSave As Color

    ''' <summary>
    ''' A Stopwatch, despite the name. It measures elapsed time only and raises no events.
    ''' </summary>
    Private marketSelectTimer As Stopwatch
    Private firstHistoricMarketSeeked As Boolean
    Private completeRefreshMarketsSuccess As Boolean

    Public applyFullStreamAllCoupon As Boolean

End Class
