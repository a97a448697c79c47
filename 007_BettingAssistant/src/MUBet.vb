''' <summary>
''' Holds one bet's data as public fields that callers read and write directly. getClone builds a
''' separate MUBet with the same values, and CompareTo lets a list of bets be sorted by betId from
''' largest to smallest.
''' </summary>
Public Class MUBet
	Implements System.IComparable

	Public betId As Long
	Public transactionId As Long
	Public betStatus As BetStatusEnum
	Public betType As BetTypeEnum
	Public betCategoryType As BetCategoryTypeEnum
	Public betPersistenceType As BetPersistenceTypeEnum
	Public marketId As Integer
	Public matchedDate As Date
	Public cancelledDate As Date
	Public size As Double
	Public bspLiability As Double?
	Public placedDate As Date
	Public price As Double
	Public selectionId As Integer
	Public selectionName As String
	Public handicap As Double
	Public orderSeq As Long
	Public isInPlay As Boolean
	Public customerRef As String
	Public betOutcome As String
	Public profit As Double
	Public token As String
	Public fillKillDelay As Double
	Public requestedSize As Double
	Public requestedPrice As Double
	Public sizeMatched As Double
	Public matchedPortionDate As Date
	Public hb_canLapseInPlay As Boolean

	''' <summary>
	''' Copies every field declared above, one by one. A field added to the class keeps its default
	''' value in clones unless it is also assigned here.
	''' </summary>
	Public Function getClone() As MUBet
		Dim newBet As New MUBet
		With newBet
			.betCategoryType = Me.betCategoryType
			.betId = Me.betId
			.betPersistenceType = Me.betPersistenceType
			.betStatus = Me.betStatus
			.betType = Me.betType
			.bspLiability = Me.bspLiability
			.handicap = Me.handicap
			.marketId = Me.marketId
			.matchedDate = Me.matchedDate
			.orderSeq = Me.orderSeq
			.customerRef = Me.customerRef
			.placedDate = Me.placedDate
			.price = Me.price
			.selectionId = Me.selectionId
			.selectionName = Me.selectionName
			.size = Me.size
			.transactionId = Me.transactionId
			.token = Me.token
			.fillKillDelay = Me.fillKillDelay
			.requestedSize = Me.requestedSize
			.requestedPrice = Me.requestedPrice
			.sizeMatched = Me.sizeMatched
			.matchedPortionDate = Me.matchedPortionDate
			.isInPlay = Me.isInPlay
			.cancelledDate = Me.cancelledDate
			.betOutcome = Me.betOutcome
			.profit = Me.profit
			.hb_canLapseInPlay = Me.hb_canLapseInPlay
		End With
		Return newBet
	End Function

	Public Function CompareTo(obj As Object) As Integer Implements IComparable.CompareTo
		' The argument's betId is compared against this one, which reverses the usual order. With
		' this betId 5 and obj betId 9, 9.CompareTo(5) returns 1, so this bet sorts after obj. obj
		' is read late-bound, so it must expose betId.
		Return obj.betId.CompareTo(Me.betId)
	End Function
End Class
