''' <summary>
''' Bet and market codes of the exchange layer. The exchange replies name sides, order states and
''' persistence in words ("BACK", "EXECUTABLE", "LAPSE" ...); the parsers map those words to these
''' short codes, and the COM replies send the codes on as text through ToString.
''' </summary>
Public Enum BetTypeEnum
    ''' <summary>Back ("BACK").</summary>
    B
    ''' <summary>Lay ("LAY").</summary>
    L
End Enum

Public Enum BetStatusEnum
    ''' <summary>Unmatched: executable with nothing matched.</summary>
    U
    ''' <summary>Matched, or execution complete.</summary>
    M
    ''' <summary>Settled (a cleared order).</summary>
    S
    ''' <summary>Cancelled, or not found.</summary>
    C
    ''' <summary>Voided.</summary>
    V
    ''' <summary>Part matched, part unmatched.</summary>
    MU
End Enum

''' <summary>
''' What happens to the unmatched part when the market turns in play: NONE lapses ("LAPSE"), IP
''' persists ("PERSIST"), SP goes to the starting price ("MARKET_ON_CLOSE").
''' </summary>
Public Enum BetPersistenceTypeEnum
    NONE
    IP
    SP
End Enum

''' <summary>
''' E is an exchange (limit) order, M a market-on-close and L a limit-on-close starting price bet.
''' </summary>
Public Enum BetCategoryTypeEnum
    NONE
    E
    M
    L
End Enum

Public Enum MarketTypeEnum
    ''' <summary>Odds market.</summary>
    O
End Enum

Public Enum MarketTypeVariantEnum
    NONE
End Enum

Public Enum MarketStatusEnum
    ACTIVE
    INACTIVE
    SUSPENDED
    CLOSED
End Enum

''' <summary>
''' Every error code of a response has OK as 0, so callers test errorCode = 0 for success.
''' </summary>
Public Enum LoginErrorEnum
    OK
    API_ERROR
End Enum

Public Enum GetBetErrorEnum
    OK
    API_ERROR
End Enum

Public Enum GetMarketErrorEnum
    OK
    API_ERROR
End Enum

Public Enum GetAccountFundsErrorEnum
    OK
    API_ERROR
End Enum

Public Enum GetMarketProfitAndLossErrorEnum
    OK
    API_ERROR
End Enum

Public Enum PlaceBetsErrorEnum
    OK
    API_ERROR
    EVENT_SUSPENDED
End Enum

''' <summary>
''' Per-bet result of a placement; OK is 0, so resultCode &lt;&gt; 0 marks a failed bet.
''' </summary>
Public Enum PlaceBetsResultEnum
    OK
    BET_IN_PROGRESS
    CANNOT_ACCEPT_BET
    EXPOSURE_OR_AVAILABLE_BALANCE_EXCEEDED
    INVALID_SELECTION
End Enum

Public Enum UpdateBetsErrorEnum
    OK
    API_ERROR
    ACCOUNT_SUSPENDED
    BBM_DAEMON_NOT_AVAILABLE
    FROM_COUNTRY_FORBIDDEN
    INVALID_MARKET_ID
    MARKET_STATUS_INVALID
End Enum

''' <summary>
''' Per-bet result of an update, replace or cancel; OK is 0.
''' </summary>
Public Enum UpdateBetsResultEnum
    OK
    OK_REMAINING_CANCELLED
    NEW_BET_SUBMITTED_SUCCESSFULLY
    PERSISTENCE_MODIFICATION_SUCCESS
    REMAINING_SIZE_CANCELLED
    BET_CANCELLED_REMAINING_UNMATCHED
    CANCELLED_NOT_PLACED
    BET_CANNOT_BE_ACCEPTED
    BET_IN_PROGRESS
    BET_TAKEN_OR_LAPSED
    BSP_BETTING_NOT_ALLOWED
    BSP_INVALID_PERSISTENCE
    BSP_INVALID_PRICE_LIMIT
    EXCEEDED_EXPOSURE_OR_AVAILABLE_TO_BET_BALANCE
    INVALID_BET_ID
    INVALID_PRICE
    INVALID_PROFIT_RATIO
    INVALID_SIZE
    LOSS_LIMIT_EXCEEDED
    RUNNER_REMOVED
    UNKNOWN_ERROR
End Enum

Public Enum CancelBetsErrorEnum
    OK
End Enum

''' <summary>
''' Per-bet result of a cancel; OK is 0.
''' </summary>
Public Enum CancelBetsResultEnum
    OK
    REMAINING_CANCELLED
    TAKEN_OR_LAPSED
End Enum
