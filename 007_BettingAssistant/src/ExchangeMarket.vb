''' <summary>
''' A market as the exchange layer describes it. runners holds the active selections and
''' removedRunners the withdrawn ones; both are empty arrays rather than Nothing once filled.
''' </summary>
Public Class Market
    Public marketId As Integer
    Public completeMarketId As String
    Public name As String
    Public menuPath As String
    Public marketDescription As String
    Public marketDescriptionHasDate As Boolean
    Public marketStatus As MarketStatusEnum
    Public marketType As MarketTypeEnum
    Public marketTime As Date
    Public marketDisplayTime As Date
    Public eventType As String
    Public eventTypeId As Integer
    Public parentEventId As Integer
    Public countryISO3 As String
    Public numberOfWinners As Integer
    Public bspMarket As Boolean
    Public turnInPlay As Boolean
    Public runnersMayBeAdded As Boolean
    Public discountAllowed As Boolean
    Public marketBaseRate As Double
    Public licenceId As Integer
    Public hasSilks As Boolean
    Public interval As Double
    Public unit As String
    Public runners() As Runner
    Public removedRunners() As Runner
End Class

''' <summary>
''' One selection of a market. metaData holds the runner's extra details (silks, cloth number
''' ...) keyed by name, or Nothing when there are none.
''' </summary>
Public Class Runner
    Public selectionId As Integer
    Public name As String
    Public handicap As Double
    Public metaData As Hashtable
End Class

''' <summary>
''' One matched portion of a bet.
''' </summary>
Public Class Match
End Class

''' <summary>
''' Traded volume at one price, beside AvailabilityInfo, which holds what is still on offer.
''' </summary>
<Serializable()> _
Public Class VolumeInfo
    Public odds As Double
    Public totalMatchedAmount As Double
    Public totalBspBackMatchedAmount As Double
    Public totalBspLiabilityMatchedAmount As Double
End Class
