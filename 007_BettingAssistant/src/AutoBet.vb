''' <summary>
''' An automatic bet; backLaySelectionLadder hands it to the bet it places as
''' PlaceBets.autoBetUpdate.
''' </summary>
Public Class AutoBet
End Class
