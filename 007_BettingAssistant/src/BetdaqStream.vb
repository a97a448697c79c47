''' <summary>
''' Price stream of the second exchange. exchAPI reads prices from it before it asks the service.
''' </summary>
Public Class BetdaqStream
End Class
