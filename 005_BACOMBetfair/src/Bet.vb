' Carries the data of a single bet as a COM-creatable object registered under its ProgId, with
' ClassInterfaceType.None so COM callers see it through IBet. The nested enums give the numeric
' codes for category, status, side and in-play handling. The constructor fills in defaults, and
' every property simply stores or returns its backing field with no validation or cross-checking
' between fields.
Imports System.Runtime.InteropServices

<ProgId("BettingAssistantBetfair.Bet")> _
<ClassInterface(ClassInterfaceType.None)> _
Public Class Bet
Implements IBet

    ''' <summary>
    ''' Each member carries an explicit integer because COM callers pass and receive these numbers;
    ''' renumbering would silently change what an existing caller's value means.
    ''' </summary>
    Public Enum BetCategoryEnum As Integer
        NORMAL = 0
        SP = 1
        SP_WITH_LIMIT = 2
    End Enum

    Public Enum BetStatusEnum As Integer
        UNMATCHED = 0
        MATCHED = 1
        PARTIALLY_MATCHED = 2
    End Enum

    ''' <summary>
    ''' Value 2 has no name here: UNKNOWN is 3, so an integer 2 cast to BetTypeEnum yields an
    ''' unnamed value that matches none of BACK, LAY or UNKNOWN.
    ''' </summary>
    Public Enum BetTypeEnum As Integer
        BACK = 0
        LAY = 1
        UNKNOWN = 3
    End Enum

    ''' <summary>
    ''' APPLICATION_SETTING is the constructor's default, so a bet keeps that value unless the
    ''' caller picks one of the other three.
    ''' </summary>
    Public Enum KeepBetTypeEnum As Integer
        CANCEL_IN_PLAY = 0
        KEEP_IN_PLAY = 1
        SP_IN_PLAY = 2
        APPLICATION_SETTING = 3
    End Enum

    ''' <summary>
    ''' Backing fields for the properties below; _ref and the three Date fields are the only ones
    ''' the constructor leaves untouched, so _ref starts as Nothing and the dates hold Date's
    ''' default value.
    ''' </summary>
    Private _selectionNumber As Integer
    Private _ref As String
    Private _betType As BetTypeEnum
    Private _size As Double
    Private _price As Double
    Private _selectionId As Integer
    Private _marketId As Integer
    Private _betCategory As BetCategoryEnum
    Private _betStatus As BetStatusEnum
    Private _errorCode As String
    Private _matchedDate As Date
    Private _matchedSize As Double
    Private _profit As Double
    Private _remainingSize As Double
    Private _avgPrice As Double
    Private _selectionName As String
    Private _token As String
    Private _fillKillDelay As Double
    Private _keepBetType As KeepBetTypeEnum
    Private _resultCode As String
    Private _handicap As Double
    Private _placedDate As Date
    Private _cancelledDate As Date
    Private _sizeCancelled As Double
    Private _result As String
    Private _useCustomCol As Integer
    Private _tabIndex As Integer

    ''' <summary>
    ''' Assigns defaults through the property setters rather than the fields, which comes to the
    ''' same thing since each setter only stores its value; strings start empty rather than Nothing,
    ''' numbers at zero, and the enums at BACK, NORMAL, UNMATCHED and APPLICATION_SETTING.
    ''' </summary>
    Public Sub New()
        selectionNumber = 0
        betType = BetTypeEnum.BACK 'BACK
        size = 0
        price = 0
        selectionId = 0
        marketId = 0
        betCategory = BetCategoryEnum.NORMAL 'NORMAL
        betStatus = BetStatusEnum.UNMATCHED 'UNMATCHED
        errorCode = ""
        matchedSize = 0
        profit = 0
        remainingSize = 0
        avgPrice = 0
        selectionName = ""
        token = ""
        ' The one numeric default that is not zero, so code reading it can tell a freshly
        ' constructed bet (-1) from one where 0 was set explicitly.
        fillKillDelay = -1
        keepBetType = KeepBetTypeEnum.APPLICATION_SETTING 'APPLICATION_SETTING
        resultCode = ""
        handicap = 0
        sizeCancelled = 0
        result = ""
        useCustomCol = 0
        tabIndex = 0

        token = ""
    End Sub

    Public Property selectionNumber() As Integer Implements IBet.selectionNumber
        Get
            Return _selectionNumber
        End Get
        Set(value As Integer)
            _selectionNumber = value
        End Set
    End Property

    ''' <summary>
    ''' Not set by the constructor, so it returns Nothing until a caller assigns it.
    ''' </summary>
    Public Property ref() As String Implements IBet.ref
        Get
            Return _ref
        End Get
        Set(ByVal value As String)
            _ref = value
        End Set
    End Property

    Public Property betType() As BetTypeEnum Implements IBet.betType
        Get
            Return _betType
        End Get
        Set(ByVal value As BetTypeEnum)
            _betType = value
        End Set
    End Property

    Public Property size() As Double Implements IBet.size
        Get
            Return _size
        End Get
        Set(value As Double)
            _size = value
        End Set
    End Property

    Public Property price() As Double Implements IBet.price
        Get
            Return _price
        End Get
        Set(ByVal value As Double)
            _price = value
        End Set
    End Property

    Public Property selectionId() As Integer Implements IBet.selectionId
        Get
            Return _selectionId
        End Get
        Set(value As Integer)
            _selectionId = value
        End Set
    End Property

    Public Property marketId() As Integer Implements IBet.marketId
        Get
            Return _marketId
        End Get
        Set(value As Integer)
            _marketId = value
        End Set
    End Property

    Public Property betCategory() As BetCategoryEnum Implements IBet.betCategory
        Get
            Return _betCategory
        End Get
        Set(ByVal value As BetCategoryEnum)
            _betCategory = value
        End Set
    End Property

    'has the bet been matched ?
    Public Property betStatus() As BetStatusEnum Implements IBet.betStatus
        Get
            Return _betStatus
        End Get
        Set(value As BetStatusEnum)
            _betStatus = value
        End Set
    End Property

    Public Property errorCode() As String Implements IBet.errorCode
        Get
            Return _errorCode
        End Get
        Set(value As String)
            _errorCode = value
        End Set
    End Property

    ''' <summary>
    ''' Holds Date's default value until assigned, as do placedDate and cancelledDate; there is no
    ''' separate flag for a date that has not been set.
    ''' </summary>
    Public Property matchedDate() As Date Implements IBet.matchedDate
        Get
            Return _matchedDate
        End Get
        Set(value As Date)
            _matchedDate = value
        End Set
    End Property

    ''' <summary>
    ''' matchedSize, remainingSize, size and sizeCancelled are independent fields: no setter updates
    ''' the others, so a caller changing one must keep the rest consistent itself.
    ''' </summary>
    Public Property matchedSize() As Double Implements IBet.matchedSize
        Get
            Return _matchedSize
        End Get
        Set(value As Double)
            _matchedSize = value
        End Set
    End Property

    Public Property profit() As Double Implements IBet.profit
        Get
            Return _profit
        End Get
        Set(value As Double)
            _profit = value
        End Set
    End Property

    Public Property remainingSize() As Double Implements IBet.remainingSize
        Get
            Return _remainingSize
        End Get
        Set(value As Double)
            _remainingSize = value
        End Set
    End Property

    ''' <summary>
    ''' Separate from price and starting at zero; nothing here computes it from matched amounts, so
    ''' it holds whatever the caller last stored.
    ''' </summary>
    Public Property avgPrice() As Double Implements IBet.avgPrice
        Get
            Return _avgPrice
        End Get
        Set(value As Double)
            _avgPrice = value
        End Set
    End Property

    Public Property selectionName() As String Implements IBet.selectionName
        Get
            Return _selectionName
        End Get
        Set(value As String)
            _selectionName = value
        End Set
    End Property

    Public Property token() As String Implements IBet.token
        Get
            Return _token
        End Get
        Set(value As String)
            _token = value
        End Set
    End Property

    Public Property fillKillDelay() As Double Implements IBet.fillKillDelay
        Get
            Return _fillKillDelay
        End Get
        Set(value As Double)
            _fillKillDelay = value
        End Set
    End Property

    ''' <summary>
    ''' The setter does no range check, so an integer outside 0 to 3 converted to KeepBetTypeEnum is
    ''' stored as is.
    ''' </summary>
    Public Property keepBetType() As KeepBetTypeEnum Implements IBet.keepBetType
        Get
            Return _keepBetType
        End Get
        Set(value As KeepBetTypeEnum)
            _keepBetType = value
        End Set
    End Property

    Public Property resultCode() As String Implements IBet.resultCode
        Get
            Return _resultCode
        End Get
        Set(value As String)
            _resultCode = value
        End Set
    End Property

    Public Property handicap() As Double Implements IBet.handicap
        Get
            Return _handicap
        End Get
        Set(value As Double)
            _handicap = value
        End Set
    End Property

    Public Property placedDate() As Date Implements IBet.placedDate
        Get
            Return _placedDate
        End Get
        Set(value As Date)
            _placedDate = value
        End Set
    End Property


    Public Property cancelledDate() As Date Implements IBet.cancelledDate
        Get
            Return _cancelledDate
        End Get
        Set(value As Date)
            _cancelledDate = value
        End Set
    End Property


    Public Property sizeCancelled() As Double Implements IBet.sizeCancelled
        Get
            Return _sizeCancelled
        End Get
        Set(value As Double)
            _sizeCancelled = value
        End Set
    End Property

    ''' <summary>
    ''' result and resultCode are separate strings, both starting empty; setting one leaves the
    ''' other unchanged.
    ''' </summary>
    Public Property result() As String Implements IBet.result
        Get
            Return _result
        End Get
        Set(value As String)
            _result = value
        End Set
    End Property

    Public Property tabIndex() As Integer Implements IBet.tabIndex
        Get
            Return _tabIndex
        End Get
        Set(value As Integer)
            _tabIndex = value
        End Set
    End Property

    ''' <summary>
    ''' Stored as an Integer rather than a Boolean; the constructor starts it at 0 and the setter
    ''' keeps any value given.
    ''' </summary>
    Public Property useCustomCol() As Integer Implements IBet.useCustomCol
        Get
            Return _useCustomCol
        End Get
        Set(ByVal value As Integer)
            _useCustomCol = value
        End Set
    End Property

End Class
