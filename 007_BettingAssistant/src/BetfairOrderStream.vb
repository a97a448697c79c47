''' <summary>
''' Order stream of the exchange. exchAPI holds one for the live account and one for the replay
''' of historic markets, which also keeps the test bets and balance of that replay.
''' </summary>
Public Class BetfairOrderStream
End Class
