' Holds one traded-volume row: a price with its total matched amount and two BSP matched amounts.
' TradedVolumeSelection groups these rows in its tradedVolumes array.
Imports System.Runtime.InteropServices

Public Interface ITradedVolume
    Property price As Double
    Property totalBspBackMatchedAmount As Double
    Property totalBspLiabilityMatchedAmount As Double
    Property totalMatchedAmount As Double
End Interface

''' <summary>
''' COM clients can create it by ProgId and see only ITradedVolume members.
''' </summary>
<ProgId("BettingAssistantBetfair.TradedVolume")>
<ClassInterface(ClassInterfaceType.None)>
Public Class TradedVolume
    Implements ITradedVolume


    Property price As Double Implements ITradedVolume.price
    Property totalBspBackMatchedAmount As Double Implements ITradedVolume.totalBspBackMatchedAmount
    Property totalBspLiabilityMatchedAmount As Double Implements ITradedVolume.totalBspLiabilityMatchedAmount
    Property totalMatchedAmount As Double Implements ITradedVolume.totalMatchedAmount

End Class
