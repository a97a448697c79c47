''' <summary>
''' Holds one market's traded-volume hashtable stamped with a time in ticks.
''' </summary>
Public Class TradedVolumesWithTime
    Public tradedVolumes As Hashtable
    Public timeTicks As Long
    Public marketId As Long
End Class
