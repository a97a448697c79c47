' Defines the data objects that COM clients read: depth at a single price, a selection with its
' depth ladder, sports, events or markets, and a flat per-selection price snapshot.
' ClassInterfaceType.None suppresses the generated class interface, so each class is reached only
' through the interface it implements, and is registered under its ProgId. MarketDepth,
' MarketDepthSelection and Price are mutable property bags that other code fills one field at a
' time. A MarketDepthSelection holds an array of MarketDepth rows. BfSport and BfEvent receive
' every value in their constructor and expose it read-only.
Imports System.Runtime.InteropServices


''' <summary>
''' One row of depth at a single price, holding the back and lay amounts available and the two BSP
''' totals. There is no validation, so an amount that was never set reads as 0 and cannot be told
''' apart from a real 0.
''' </summary>
<ClassInterface(ClassInterfaceType.None)>
<ProgId("BettingAssistantBetfair.MarketDepth")>
Public Class MarketDepth
    Implements IMarketDepth

    Private _price As Double
    ''' <summary>
    ''' price identifies the row, but nothing here keeps the rows of a MarketDepthSelection unique
    ''' or sorted by it.
    ''' </summary>
    Public Property price() As Double Implements IMarketDepth.price
        Get
            Return _price
        End Get
        Set(ByVal value As Double)
            _price = value
        End Set
    End Property

    Private _backAmountAvailable As Double
    Public Property backAmountAvailable() As Double Implements IMarketDepth.backAmountAvailable
        Get
            Return _backAmountAvailable
        End Get
        Set(ByVal value As Double)
            _backAmountAvailable = value
        End Set
    End Property

    Private _layAmountAvailable As Double
    Public Property layAmountAvailable() As Double Implements IMarketDepth.layAmountAvailable
        Get
            Return _layAmountAvailable
        End Get
        Set(ByVal value As Double)
            _layAmountAvailable = value
        End Set
    End Property

    Private _totalBSPBackAmountAvailable As Double
    Public Property totalBSPBackAmountAvailable() As Double Implements IMarketDepth.totalBSPBackAmountAvailable
        Get
            Return _totalBSPBackAmountAvailable
        End Get
        Set(ByVal value As Double)
            _totalBSPBackAmountAvailable = value
        End Set
    End Property

    Private _totalBSPLayAmountAvailable As Double
    Public Property totalBSPLayAmountAvailable() As Double Implements IMarketDepth.totalBSPLayAmountAvailable
        Get
            Return _totalBSPLayAmountAvailable
        End Get
        Set(ByVal value As Double)
            _totalBSPLayAmountAvailable = value
        End Set
    End Property
End Class

''' <summary>
''' Summary figures for one selection plus its depth rows in prices. Its ProgId ends in
''' DepthSelection rather than the class name, so a COM client must create it by that name.
''' </summary>
<ClassInterface(ClassInterfaceType.None)>
<ProgId("BettingAssistantBetfair.DepthSelection")>
Public Class MarketDepthSelection
    Implements IMarketDepthSelection

    Private _selectionName As String
    Public Property selectionName() As String Implements IMarketDepthSelection.selectionName
        Get
            Return _selectionName
        End Get
        Set(ByVal value As String)
            _selectionName = value
        End Set
    End Property

    Private _totalAmountMatched As Double
    Public Property totalAmountMatched() As Double Implements IMarketDepthSelection.totalAmountMatched
        Get
            Return _totalAmountMatched
        End Get
        Set(ByVal value As Double)
            _totalAmountMatched = value
        End Set
    End Property

    Private _lastPriceMatched As Double
    Public Property lastPriceMatched() As Double Implements IMarketDepthSelection.lastPriceMatched
        Get
            Return _lastPriceMatched
        End Get
        Set(ByVal value As Double)
            _lastPriceMatched = value
        End Set
    End Property

    Private _handicap As Double
    Public Property handicap() As Double Implements IMarketDepthSelection.handicap
        Get
            Return _handicap
        End Get
        Set(ByVal value As Double)
            _handicap = value
        End Set
    End Property

    Private _reductionFactor As Double
    Public Property reductionFactor() As Double Implements IMarketDepthSelection.reductionFactor
        Get
            Return _reductionFactor
        End Get
        Set(ByVal value As Double)
            _reductionFactor = value
        End Set
    End Property

    Private _farSPPrice As Double
    Public Property farSPPrice() As Double Implements IMarketDepthSelection.farSPPrice
        Get
            Return _farSPPrice
        End Get
        Set(ByVal value As Double)
            _farSPPrice = value
        End Set
    End Property

    Private _nearSPPrice As Double
    Public Property nearSPPrice() As Double Implements IMarketDepthSelection.nearSPPrice
        Get
            Return _nearSPPrice
        End Get
        Set(ByVal value As Double)
            _nearSPPrice = value
        End Set
    End Property

    Private _actualSPPrice As Double
    Public Property actualSPPrice() As Double Implements IMarketDepthSelection.actualSPPrice
        Get
            Return _actualSPPrice
        End Get
        Set(ByVal value As Double)
            _actualSPPrice = value
        End Set
    End Property

    ''' <summary>
    ''' The setter stores the array reference it receives without copying. A caller that later
    ''' changes the elements changes what this property returns. The field stays Nothing until it is
    ''' set.
    ''' </summary>
    Private _prices As MarketDepth()
    Public Property prices() As MarketDepth() Implements IMarketDepthSelection.prices
        Get
            Return _prices
        End Get
        Set(ByVal value As MarketDepth())
            _prices = value
        End Set
    End Property
End Class

''' <summary>
''' An immutable pair of a sport name and its numeric id. It has only a parameterised constructor,
''' so COM clients cannot create it through its ProgId. Instances are built in .NET code and read
''' through IBfSport.
''' </summary>
<ClassInterface(ClassInterfaceType.None)>
<ProgId("BettingAssistantBetfair.BfSport")>
Public Class BfSport
    Implements IBfSport

    Private _sport As String
    Private _sportId As Integer

    Sub New(ByVal sportValue As String, ByVal sportIdValue As Integer)
        _sport = sportValue
        _sportId = sportIdValue
    End Sub

    Public ReadOnly Property sport() As String Implements IBfSport.sport
        Get
            Return _sport
        End Get
    End Property

    Public ReadOnly Property sportId() As Integer Implements IBfSport.sportId
        Get
            Return _sportId
        End Get
    End Property
End Class

''' <summary>
''' An event or a market, told apart by isMarket. Every value is fixed at construction. Like
''' BfSport, it has no parameterless constructor, so COM clients can only receive it, never create
''' it.
''' </summary>
<ClassInterface(ClassInterfaceType.None)>
<ProgId("BettingAssistantBetfair.BfEvent")>
Public Class BfEvent
    Implements IBfEvent

    Private _isMarket As Boolean
    Private _event As String
    Private _eventId As Integer
    Private _startTime As DateTime
    Private _exchangeId As Integer
    Private _turnInPlay As String
    Private _bspMarket As String

    Sub New(ByVal eventValue As String, ByVal eventIdValue As Integer, ByVal startTimeValue As Date, ByVal exchangeId As Integer, marketType As String, turnInPlay As String, bspMarket As String)
        _event = eventValue
        _eventId = eventIdValue
        _startTime = startTimeValue
        _exchangeId = exchangeId
        ' Only a marketType equal to "M" marks a market; any other value, including Nothing, gives
        ' False. The marketType text itself is not kept.
        _isMarket = (marketType = "M")
        ' turnInPlay and bspMarket are kept as the raw strings passed in and are not converted to
        ' Boolean, so readers must interpret their values themselves.
        _turnInPlay = turnInPlay
        _bspMarket = bspMarket
    End Sub

    Public ReadOnly Property eventName() As String Implements IBfEvent.eventName
        Get
            Return _event
        End Get
    End Property

    Public ReadOnly Property eventId() As Integer Implements IBfEvent.eventId
        Get
            Return _eventId
        End Get
    End Property
    Public ReadOnly Property exchangeId() As Integer Implements IBfEvent.exchangeId
        Get
            Return _exchangeId
        End Get
    End Property

    Public ReadOnly Property startTime() As Date Implements IBfEvent.startTime
        Get
            Return _startTime
        End Get
    End Property

    Public ReadOnly Property turnInPlay() As String Implements IBfEvent.turnInPlay
        Get
            Return _turnInPlay
        End Get
    End Property

    Public ReadOnly Property bspMarket() As String Implements IBfEvent.bspMarket
        Get
            Return _bspMarket
        End Get
    End Property

    Public ReadOnly Property isMarket() As Boolean Implements IBfEvent.isMarket
        Get
            Return _isMarket
        End Get
    End Property
End Class

''' <summary>
''' Flat snapshot of one selection: three back and three lay levels as separate odds/money pairs
''' numbered 1 to 3, then matched amounts, status flags and identifiers. Each member is a separate
''' field with no cross-checks. The odds and money of a level can be set independently, and nothing
''' keeps inPlay, suspended and closed consistent with each other.
''' </summary>
<ClassInterface(ClassInterfaceType.None)>
<ProgId("BettingAssistantBetfair.Price")>
Public Class Price
    Implements IPrice

    Private _selection As String
    Public Property selection() As String Implements IPrice.selection
        Get
            Return _selection
        End Get
        Set(ByVal value As String)
            _selection = value
        End Set
    End Property

    ''' <summary>
    ''' The fields are declared as back 3, 2, 1 and then lay 1, 2, 3. The numbers in the property
    ''' names identify each level, not the declaration order.
    ''' </summary>
    Private _backOdds3 As Double
    Public Property backOdds3() As Double Implements IPrice.backOdds3
        Get
            Return _backOdds3
        End Get
        Set(ByVal value As Double)
            _backOdds3 = value
        End Set
    End Property

    Private _backMoney3 As Double
    Public Property backMoney3() As Double Implements IPrice.backMoney3
        Get
            Return _backMoney3
        End Get
        Set(ByVal value As Double)
            _backMoney3 = value
        End Set
    End Property

    Private _backOdds2 As Double
    Public Property backOdds2() As Double Implements IPrice.backOdds2
        Get
            Return _backOdds2
        End Get
        Set(ByVal value As Double)
            _backOdds2 = value
        End Set
    End Property

    Private _backMoney2 As Double
    Public Property backMoney2() As Double Implements IPrice.backMoney2
        Get
            Return _backMoney2
        End Get
        Set(ByVal value As Double)
            _backMoney2 = value
        End Set
    End Property

    Private _backOdds1 As Double
    Public Property backOdds1() As Double Implements IPrice.backOdds1
        Get
            Return _backOdds1
        End Get
        Set(ByVal value As Double)
            _backOdds1 = value
        End Set
    End Property

    Private _backMoney1 As Double
    Public Property backMoney1() As Double Implements IPrice.backMoney1
        Get
            Return _backMoney1
        End Get
        Set(ByVal value As Double)
            _backMoney1 = value
        End Set
    End Property

    Private _layOdds1 As Double
    Public Property layOdds1() As Double Implements IPrice.layOdds1
        Get
            Return _layOdds1
        End Get
        Set(ByVal value As Double)
            _layOdds1 = value
        End Set
    End Property

    Private _layMoney1 As Double
    Public Property layMoney1() As Double Implements IPrice.layMoney1
        Get
            Return _layMoney1
        End Get
        Set(ByVal value As Double)
            _layMoney1 = value
        End Set
    End Property

    Private _layOdds2 As Double
    Public Property layOdds2() As Double Implements IPrice.layOdds2
        Get
            Return _layOdds2
        End Get
        Set(ByVal value As Double)
            _layOdds2 = value
        End Set
    End Property

    Private _layMoney2 As Double
    Public Property layMoney2() As Double Implements IPrice.layMoney2
        Get
            Return _layMoney2
        End Get
        Set(ByVal value As Double)
            _layMoney2 = value
        End Set
    End Property

    Private _layOdds3 As Double
    Public Property layOdds3() As Double Implements IPrice.layOdds3
        Get
            Return _layOdds3
        End Get
        Set(ByVal value As Double)
            _layOdds3 = value
        End Set
    End Property

    Private _layMoney3 As Double
    Public Property layMoney3() As Double Implements IPrice.layMoney3
        Get
            Return _layMoney3
        End Get
        Set(ByVal value As Double)
            _layMoney3 = value
        End Set
    End Property

    Private _liability As Double
    Public Property liability() As Double Implements IPrice.liability
        Get
            Return _liability
        End Get
        Set(ByVal value As Double)
            _liability = value
        End Set
    End Property

    Private _reductionFactor As Double
    Public Property reductionFactor() As Double Implements IPrice.reductionFactor
        Get
            Return _reductionFactor
        End Get
        Set(ByVal value As Double)
            _reductionFactor = value
        End Set
    End Property


    Private _lastMatched As Double
    Public Property lastMatched() As Double Implements IPrice.lastMatched
        Get
            Return _lastMatched
        End Get
        Set(ByVal value As Double)
            _lastMatched = value
        End Set
    End Property

    Private _totalMatched As Double
    Public Property totalMatched() As Double Implements IPrice.totalMatched
        Get
            Return _totalMatched
        End Get
        Set(ByVal value As Double)
            _totalMatched = value
        End Set
    End Property

    Private _inPlay As Boolean
    Public Property inPlay() As Boolean Implements IPrice.inPlay
        Get
            Return _inPlay
        End Get
        Set(ByVal value As Boolean)
            _inPlay = value
        End Set
    End Property

    Private _suspended As Boolean
    Public Property suspended() As Boolean Implements IPrice.suspended
        Get
            Return _suspended
        End Get
        Set(ByVal value As Boolean)
            _suspended = value
        End Set
    End Property

    Private _closed As Boolean
    Public Property closed() As Boolean Implements IPrice.closed
        Get
            Return _closed
        End Get
        Set(ByVal value As Boolean)
            _closed = value
        End Set
    End Property

    ''' <summary>
    ''' A String, not a Date, so it carries whatever text the filling code supplies, and it is
    ''' Nothing until set.
    ''' </summary>
    Private _timeOfWithdrawal As String
    Public Property timeOfWithdrawal() As String Implements IPrice.timeOfWithdrawal
        Get
            Return _timeOfWithdrawal
        End Get
        Set(ByVal value As String)
            _timeOfWithdrawal = value
        End Set
    End Property

    Private _nonRunner As Boolean
    Public Property nonRunner() As Boolean Implements IPrice.nonRunner
        Get
            Return _nonRunner
        End Get
        Set(ByVal value As Boolean)
            _nonRunner = value
        End Set
    End Property

    ''' <summary>
    ''' marketId is text while selectionId is an Integer, so the market key is passed through
    ''' exactly as supplied, with no numeric conversion.
    ''' </summary>
    Private _marketId As String
    Public Property marketId() As String Implements IPrice.marketId
        Get
            Return _marketId
        End Get
        Set(ByVal value As String)
            _marketId = value
        End Set
    End Property
    Private _numberOfWinners As Integer
    Public Property numberOfWinners() As Integer Implements IPrice.numberOfWinners
        Get
            Return _numberOfWinners
        End Get
        Set(ByVal value As Integer)
            _numberOfWinners = value
        End Set
    End Property

    Private _inPlayDelay As Integer
    Public Property inPlayDelay() As Integer Implements IPrice.inPlayDelay
        Get
            Return _inPlayDelay
        End Get
        Set(ByVal value As Integer)
            _inPlayDelay = value
        End Set
    End Property

    Private _selectionId As Integer
    Public Property selectionId() As Integer Implements IPrice.selectionId
        Get
            Return _selectionId
        End Get
        Set(ByVal value As Integer)
            _selectionId = value
        End Set
    End Property

    Private _averagePriceMatched As Double
    Public Property averagePriceMatched() As Double Implements IPrice.averagePriceMatched
        Get
            Return _averagePriceMatched
        End Get
        Set(ByVal value As Double)
            _averagePriceMatched = value
        End Set
    End Property

    Private _sp As Double
    Public Property sp() As Double Implements IPrice.sp
        Get
            Return _sp
        End Get
        Set(ByVal value As Double)
            _sp = value
        End Set
    End Property
    ''' <summary>
    ''' Public parameterless constructor, which COM needs to create the object through its ProgId.
    ''' It leaves every field at its default: 0, False or Nothing.
    ''' </summary>
    Public Sub New()
    End Sub


End Class
