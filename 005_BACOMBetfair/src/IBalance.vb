''' <summary>
''' Contract for a balance record holding two settable Double amounts and nothing derived.
''' </summary>
Public Interface IBalance
    Property availBalance As Double
    Property exposure As Double
End Interface
