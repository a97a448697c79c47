''' <summary>
''' Contract for one bet record, with its price, sizes, dates, status codes and the selection and
''' tab it belongs to, all as plain read/write properties that hold no logic.
''' </summary>
Public Interface IBet
    Property avgPrice As Double
    ''' <summary>
    ''' The category, status, type and keepBetType values use enums nested in Bet, so each of these
    ''' properties accepts only that enum's members.
    ''' </summary>
    Property betCategory As Bet.BetCategoryEnum
    Property betStatus As Bet.BetStatusEnum
    Property betType As Bet.BetTypeEnum
    Property cancelledDate As Date
    Property errorCode As String
    Property fillKillDelay As Double
    Property handicap As Double
    Property keepBetType As Bet.KeepBetTypeEnum
    Property marketId As Integer
    Property matchedDate As Date
    Property matchedSize As Double
    Property placedDate As Date
    Property price As Double
    Property profit As Double

    Property ref As String
    Property remainingSize As Double
    Property result As String
    Property resultCode As String
    Property selectionNumber As Integer

    Property selectionName As String
    Property selectionId As Integer

    Property size As Double
    Property sizeCancelled As Double
    Property token As String
    Property tabIndex As Integer
    Property useCustomCol As Integer
End Interface
