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
