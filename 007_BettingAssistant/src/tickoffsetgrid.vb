''' <summary>
''' Two field-only classes with no logic, one linking a selection to a tickOffsetRef, one holding a
''' test bet's odds, stake and type.
''' </summary>
Public Class tickOffsetRefParams
    '  key variables 
    Public ref As String

    ' horse variables
    Public selecId As Integer
    Public selecName As String


    Public tickOffsetRef As String
    Public partialOffsetBet As Boolean
End Class

Public Class testBetParams
    Public selectionId As Long
    Public odds As Decimal
    Public stake As Decimal
    Public betType As String
End Class
