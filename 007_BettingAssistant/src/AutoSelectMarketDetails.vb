''' <summary>
''' State kept per auto-select tab: the last market chosen and whether an event load or getMarket
''' call is in progress.
''' </summary>
Public Class AutoSelectMarketDetails
    Public marketResp As GetMarketResp 'last market selected
    Public pendingMarketResp As Boolean 'set if a getMarket rpc is pending for this autoSelect tab
    Public quickPickIndex As Integer 'last marketIndex selected
    Public bfEvent As BetfairEvent
    Public eventNode As eventTreeNode
    Public loading As Boolean 'set while we load a new event
    Public timeLoading As Integer 'time we set loading to true 'reset loading if it has been more than 20s
    Public marketId As Integer 'last marketId selected (set up from autoSelectData
End Class
