' Groups a selection's traded volume: its name, actualBsp and selection-level BSP totals, with
' per-price TradedVolume rows in tradedVolumes. getAllTradedVolume returns an array of these.
Imports System.Runtime.InteropServices


Public Interface ITradedVolumeSelection
    Property actualBsp As Double
    Property selectionName As String
    Property totalBspBackMatchedAmount As Double
    Property totalBspLiabilityMatchedAmount As Double
    ''' <summary>
    ''' Typed as an array of the concrete TradedVolume class rather than ITradedVolume, so COM
    ''' clients receive class instances and reach their members through ITradedVolume.
    ''' </summary>
    Property tradedVolumes As TradedVolume()

End Interface

<ProgId("BettingAssistantBetfair.TVSelection")>
<ClassInterface(ClassInterfaceType.None)>
Public Class TradedVolumeSelection
    Implements ITradedVolumeSelection

    Property selectionName As String Implements ITradedVolumeSelection.selectionName
    Property actualBsp As Double Implements ITradedVolumeSelection.actualBsp
    Property totalBspBackMatchedAmount As Double Implements ITradedVolumeSelection.totalBspBackMatchedAmount
    Property totalBspLiabilityMatchedAmount As Double Implements ITradedVolumeSelection.totalBspLiabilityMatchedAmount
    Property tradedVolumes As TradedVolume() Implements ITradedVolumeSelection.tradedVolumes
End Class
