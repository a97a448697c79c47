' Declares types used by the betfair tab page: private and public structures that group bet,
' system, Excel, market and matched-weight settings, and delegate types for the page's events and
' for calls made through delegates. Small helper classes follow. Some are plain records: a deleted
' bet reference, a time-stamped activity entry, an Excel event record, and the holders behind a
' go-to-market request. Others customise controls: a label that shows its text as its string form,
' a stake-editing text box that pauses application-level key handling while focused, and a layout
' panel whose directed selection does nothing. The last group are comparable wrappers that sort
' odds and numeric strings ascending.
Imports System.Data.SqlClient
Imports Betting_Assistant.Module1
Imports System.IO
Imports Microsoft.Win32
Imports System.Web.Services.Protocols
Imports <xmlns:ns1="BFGlobalService">
Imports System.Data.Common
Imports System.Data.OleDb
Imports TimeZoneConverter
Imports System.Net.Http

Partial Public Class betfairTabPage
    Inherits TabPage


    Private Structure betsManDataBetStruc
        Dim selecId As Long
        Dim odds As Decimal
        Dim stake As Decimal
        Dim betType As String
    End Structure
    ''' <summary>
    ''' The selec array is a reference type inside a value type, so copying this structure copies
    ''' the Boolean flags, stake and timing, but both copies share one selec array.
    ''' </summary>
    Public Structure GreyhoundSystemStruc
        Dim betType As BetTypeEnum
        Dim profitLiab As Boolean
        Dim selec() As Boolean
        Dim stake As Decimal
        Dim secondsBeforeStart As Integer
        Dim active As Boolean
        Dim betPlaced As Boolean
    End Structure
    Public Structure POINTSTRUC
        Dim x As Integer
        Dim y As Integer
    End Structure
    Public Structure excelConnectionInfo
        Dim excelSheet As String
        Dim excelWorkBook As String
        Dim excelFileName As String
        Dim autoSelectClearsTriggers As Boolean
        Dim manualSelectClearsTriggers As Boolean
        Dim clearTriggerClearsOdds As Boolean
        Dim excelCell As String
        Dim resultsSheet As String
        Dim logResults As Boolean
        Dim showBalanceInExcel As Boolean
    End Structure
    ''' <summary>
    ''' Stake and odds are held as Strings, not numbers. The trade and stake arrays are independent
    ''' fields: nothing here keeps their lengths equal. Copying the structure shares these arrays
    ''' between the copies.
    ''' </summary>
    Public Structure marketOptions
        Dim id As String
        Dim stake As String
        Dim layOdds As String
        Dim backOdds As String
        Dim cancelRemainWhenMatched As Boolean
        Dim dutchProfitReq As String
        Dim verifyBets As String
        Dim tradingMode As Boolean
        Dim overrideOdds As Boolean
        Dim refreshRate As Decimal
        Dim openTrades As Integer
        Dim tradeSelection() As String
        Dim tradeStatus() As String
        Dim tradeReqStake() As String
        Dim levelProfitStake() As String
        Dim matchedOdds() As String
        Dim backStakes() As String
        Dim layStakes() As String
        Dim stakesSelec() As String
    End Structure
    Public Structure matchedWeight
        Dim impliedChance As Decimal
        Dim matched As Decimal
        Dim matchedPerc As Decimal
    End Structure

    ''' <summary>
    ''' These public delegate signatures fix what each event handler receives. Several pass the
    ''' raising betfairTabPage, so one handler can serve many tabs.
    ''' </summary>
    Public Delegate Sub betsManagerResizedEventHandler()
    Public Delegate Sub betsUpdatedEventHandler(ByVal tb As betfairTabPage, ByVal betsChanged As Boolean)
    Public Delegate Sub cancelUnmatchedInProgressEventHandler(ByVal betType As String, ByVal selecId As String)
    Public Delegate Sub centreAllLaddersHotKeyPressedEventHandler()
    Public Delegate Sub countDownUpdatedEventHandler()
    Public Delegate Sub inPlayStatusChangedEventHandler()
    Public Delegate Sub ladderProfitUpdatedEventHandler()
    Public Delegate Sub ladderRunnerSelectedEventHandler(ByVal ladderNo As Integer, ByVal selecIdx As Integer)
    Public Delegate Sub marketLoadedEventHandler()
    Public Delegate Sub marketSettledEventHandler(ByVal tb As betfairTabPage)
    Public Delegate Sub priceHistoryClearedEventHandler()
    Public Delegate Sub pricesDisplayUpdatedEventHandler(ByVal tb As betfairTabPage)
    Public Delegate Sub refreshChangedEventHandler(ByVal refreshRate As String)
    Public Delegate Sub removingFromCouponEventHandler()
    Public Delegate Sub silksUpdatedEventHandler()
    Public Delegate Sub sortLaddersHotKeyPressedEventHandler(ByVal runnerOdds() As LadderPanel.runnerNameOddsStruc)
    Public Delegate Sub stopLossCancelledEventHandler(ByVal selecId As Integer)
    Public Delegate Sub suspendReasonUpdatedEventHandler(ByVal marketId As String, ByVal reason As String)
    Public Delegate Sub tabClosingEventHandler()
    Public Delegate Sub updateLadderBetsReqEventHandler()

    ''' <summary>
    ''' These private delegate types match the signatures of methods called through them. Because
    ''' TabPage inherits Control, such delegates fit Control.Invoke or BeginInvoke.
    ''' </summary>
    Private Delegate Sub matchedBetsChangedDeleg()
    Private Delegate Sub display()
    ''' <summary>
    ''' Each bet attribute arrives as its own array, and the signature does not tie their lengths
    ''' together. The message, record flag, stop-loss form and keys are single values.
    ''' </summary>
    Private Delegate Sub multiBetDeleg(ByVal desc() As String, ByVal market() As String, ByVal subMarket() As String, ByVal selec() As String, ByVal selecName() As String, ByVal betType() As String, ByVal betOdds() As String, ByVal betStake() As String, ByVal tickOffSetOriginRef() As String, ByVal keepBets() As Byte, ByVal tickOffsets() As Integer, ByVal stopLosses() As Integer, ByVal stopLossOdds() As Decimal, ByVal fillKill() As Decimal, ByVal fillKillAPI() As Boolean, ByVal allowInPlay() As Boolean, ByVal betPlacedMessage As String, ByVal recordBets As Boolean, ByVal stopLForm As StopLossBetsForm, ByVal keys() As String)
    Private Delegate Sub pricesStreamUpdatedMainThreadDeleg(ByVal marketId As Integer)
    Private Delegate Sub loadCouponMainThreadDeleg(
                                          ByVal marketIds As eventTreeNode(),
                                          getMarketResps As Hashtable
                                                            )
    ''' <summary>
    ''' The parameters match those of the GoMarketCallBack and GoMarketBackgroundRequest fields,
    ''' plus an already-fetched market response. The result comes back as a String.
    ''' </summary>
    Private Delegate Function goMarketDeleg(
                                   nde As eventTreeNode,
                                      clearCoupon As Boolean,
                                      autoSelected As Boolean,
                                      switchInterfaceOnCoupon As Boolean,
                                      marketResp As GetMarketResp
                                     ) As String
    Private Delegate Sub unsubCouponMarketsDeleg()
#If OTHER_LADDER_VERSION Then
    ' Left out of the build: this method belongs to another version's ladders and stream client
    ' (ladders, betsMan, clientId, BetfairPricesStream exist nowhere here), and nothing calls it.
    ''' <summary>
    ''' Ladder i and betsMan.bm(i) are paired by index, so bm must have at least ladders.Count
    ''' entries or this loop throws. Every ladder is emptied and its bet count zeroed before this
    ''' client's stream data is cleared.
    ''' </summary>
    Private Sub cancelUnexecutedStreamBf()
        For i = 0 To ladders.Count - 1
            ladders(i).Clear()
            betsMan.bm(i).count = 0
        Next
        BetfairPricesStream.clearData(stream.name, clientId, True)
    End Sub
#End If
    Private Delegate Sub updateAllLadderBetsDeleg()


    Private Delegate Sub refreshBetsDeleg()
    Private Delegate Sub updateMyBetsActualRefreshDeleg()

    Private Delegate Sub updateDisplayedCommissionDeleg()
    Private Delegate Sub setLastActionLabelTextDeleg(ByVal t As String, ByVal col As Color)

    Private Delegate Sub setClearStopLossButtonBackColorDeleg(ByVal col As Color)


    Private Delegate Sub cancelBetByRefDeleg(ByVal ref As String)

    Private Delegate Function getBetsDataDeleg(ByVal r As Integer, ByVal id As String) As String



    ''' <summary>
    ''' The Object array signature matches DataRowCollection.Find, which looks up a row by
    ''' primary-key values and returns Nothing when no row matches.
    ''' </summary>
    Private Delegate Function findBetsManDataRowDeleg(ByVal key() As Object) As DataRow
End Class

''' <summary>
''' Wraps only a bet reference string, so instances can be stored or passed as objects.
''' </summary>
Friend Class deletedBet
    Public ref As String
    Public Sub New(ByVal ref_ As String)
        ref = ref_
    End Sub
End Class

''' <summary>
''' Records one bet action together with its API response.
''' </summary>
Friend Class Activity
    Public bidType As String
    Public selecId As String
    Public logTime As Date
    Public odds As Decimal
    Public stake As Decimal
    Public ref As String
    Public apiResponse As String
    Public oddsMatched As Decimal
    Public stakeMatched As Decimal
    Public sizeCancelled As Decimal
    Public newRef As String
    Public Sub New(ByVal bidType_ As String, ByVal selecId_ As String, ByVal odds_ As Decimal, ByVal stake_ As Decimal, ByVal ref_ As String, ByVal apiResponse_ As String, ByVal oddsMatched_ As Decimal, ByVal stakeMatched_ As Decimal, ByVal sizeCancelled_ As Decimal, ByVal newRef_ As String)
        ' The timestamp is taken from the local clock when the entry is built, not supplied by the
        ' caller.
        Me.logTime = Now
        Me.bidType = bidType_
        Me.selecId = selecId_
        Me.odds = odds_
        Me.stake = stake_
        Me.ref = ref_
        Me.newRef = newRef_
        Me.apiResponse = apiResponse_
        Me.oddsMatched = oddsMatched_
        Me.stakeMatched = stakeMatched_
        Me.sizeCancelled = sizeCancelled_
    End Sub
End Class

''' <summary>
''' The recorded flag starts False for every new event and is only set from outside, since the
''' constructor never takes it.
''' </summary>
Public Class ExcelRecordEvent
    Public eventId As Integer
    Public eventIdPlace As Integer
    Public eventName As String
    Public eventTypeId As Integer
    Public startTime As DateTime
    Public recorded As Boolean = False
    Public Sub New(id As Integer, id1 As Integer, nme As String, typeId As Integer, tme As DateTime)
        eventId = id
        eventIdPlace = id1
        eventName = nme
        eventTypeId = typeId
        startTime = tme
    End Sub
End Class

Public Class CellLabel
    Inherits Label

    ''' <summary>
    ''' Returning Text means any list or combo box that displays items through ToString shows the
    ''' label's caption instead of its type name.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return Me.Text
    End Function
End Class

Public Class EditStakeBox
    Inherits TextBox
    Public r, c As Integer
    Public colName As String
    Public tb As betfairTabPage
    ''' <summary>
    ''' The flag is raised before the base handler runs, so application-level keyboard handling is
    ''' already paused when focus handlers fire.
    ''' </summary>
    Protected Overrides Sub OnGotFocus(e As EventArgs)
        ApplicationLevelKeyboardEvents.ignore = True
        MyBase.OnGotFocus(e)
    End Sub
    ''' <summary>
    ''' Leaving the box restores application-level key handling and hides the box, so it is visible
    ''' only while a cell is being edited.
    ''' </summary>
    Protected Overrides Sub OnLostFocus(e As EventArgs)
        ApplicationLevelKeyboardEvents.ignore = False
        Me.Visible = False
        MyBase.OnLostFocus(e)
    End Sub

End Class
Public Class SortedOddsEntry
    Implements IComparable
    Protected odds_ As Decimal
    Private oddsIndex_ As Integer
    ''' <summary>
    ''' The comparison is late bound, so obj must expose an odds member at run time. It sorts
    ''' ascending: with odds 2.5 here and 3 in obj, the result is -1.
    ''' </summary>
    Public Function CompareTo(obj As Object) As Integer Implements IComparable.CompareTo
        Return odds_.CompareTo(obj.odds)

    End Function
    Public Property odds As Decimal
        Get
            Return odds_
        End Get
        Set(value As Decimal)
            odds_ = value
        End Set
    End Property
    Public Property oddsIndex As Integer
        Get
            Return oddsIndex_
        End Get
        Set(value As Integer)
            oddsIndex_ = value
        End Set
    End Property
    ''' <summary>
    ''' oddsIndex is taken as a Decimal and converted to Integer when stored in oddsIndex_.
    ''' </summary>
    Public Sub New(ByVal odds As Decimal, oddsIndex As Decimal)
        odds_ = odds
        oddsIndex_ = oddsIndex
    End Sub

End Class
Public Class myTableLayoutPanel
    Inherits TableLayoutPanel
    ''' <summary>
    ''' An empty override means calls to Select with directed and forward arguments leave the panel
    ''' itself unselected.
    ''' </summary>
    Protected Overrides Sub [Select](directed As Boolean, forward As Boolean)

    End Sub
    Protected Overrides Sub Dispose(disposing As Boolean)
            MyBase.Dispose(disposing)

        End Sub
    End Class

Public Class NumericString
    Implements IComparable
    Public Property Value As String
    Public Sub New(ByVal s As String)
        Value = s
    End Sub
    ''' <summary>
    ''' The cast throws InvalidCastException for any other type. A Nothing argument fails when
    ''' b.Value is read. Order follows the getVal results: if getVal gives 5 for this value and 7
    ''' for b, the middle branch returns -1, so this item sorts first.
    ''' </summary>
    Public Function CompareTo(obj As Object) As Integer Implements IComparable.CompareTo
        Dim a As Integer
        Dim b As NumericString = CType(obj, NumericString)
        If getVal(b.Value) = getVal(Value) Then
            a = 0
        ElseIf getVal(b.Value) > getVal(Value) Then
            a = -1
        ElseIf getVal(b.Value) < getVal(Value) Then
            a = 1
        End If
        Return a
    End Function
    Public Overrides Function ToString() As String
        ' _Value is the backing field of the auto-property Value, so this returns the original
        ' string unchanged.
        Return _Value
    End Function
End Class

''' <summary>
''' Holds the node and the two flags matching goMarketDeleg's first three parameters.
''' </summary>
Public Class GoMarketCallBack
    Public nde As eventTreeNode
    Public clearCoupon As Boolean
    Public autoSelected As Boolean
End Class

''' <summary>
''' Each request gets its own empty Hashtable, so responses gathered for one request never mix with
''' another's. The Hashtable type matches the loadCouponMainThreadDeleg parameter.
''' </summary>
Public Class GoMarketBackgroundRequest
    Public nde As eventTreeNode
    Public clearCoupon As Boolean
    Public getMarketResps As New Hashtable
End Class
