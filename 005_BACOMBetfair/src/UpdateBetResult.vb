' Carries the outcome of updateBet and updateBetPersistence: a new reference, the stake cancelled
' and a result code.
Imports System.Runtime.InteropServices

Public Interface IUpdateBetResult
    Property newRef As String
    Property resultCode As String
    Property stakeCancelled As Double
End Interface

<ProgId("BettingAssistantBetfair.UpdateBetResult")>
<ClassInterface(ClassInterfaceType.None)>
Public Class UpdateBetResult
    Implements IUpdateBetResult

    ''' <summary>
    ''' The initialisers make a fresh result read as empty strings and zero instead of Nothing.
    ''' </summary>
    Property newRef As String = "" Implements IUpdateBetResult.newRef
    Property stakeCancelled As Double = 0.0 Implements IUpdateBetResult.stakeCancelled
    Property resultCode As String = "" Implements IUpdateBetResult.resultCode

End Class
