''' <summary>
''' Serializable record of available back, lay and BSP amounts at one odds value.
''' </summary>
<Serializable()> _
Public Class AvailabilityInfo
    Public odds As Double
    Public totalAvailableBackAmount As Double
    Public totalAvailableLayAmount As Double
    Public totalBspBackAmount As Double
    Public totalBspLayAmount As Double
End Class
