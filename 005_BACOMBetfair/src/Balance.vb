' Holds three account figures in a COM-creatable object under its ProgId; each starts at zero and
' its setter stores any value unchecked.
Imports System.Runtime.InteropServices

<ProgId("BettingAssistantBetfair.Balance")> _
<ClassInterface(ClassInterfaceType.None)> _
Public Class Balance
Implements IBalance
    Private _availBalance As Double = 0
    Private _balance As Double = 0
    Private _exposure As Double = 0

    Public Property availBalance() As Double Implements IBalance.availBalance
        Get
            Return _availBalance
        End Get
        Set(value As Double)
            _availBalance = value
        End Set
    End Property

    ''' <summary>
    ''' Implements no IBalance member, unlike the other two, so it is not part of the interface this
    ''' class exposes.
    ''' </summary>
    Public Property balance() As Double
        Get
            Return _balance
        End Get
        Set(value As Double)
            _balance = value
        End Set
    End Property

    Public Property exposure() As Double Implements IBalance.exposure
        Get
            Return _exposure
        End Get
        Set(value As Double)
            _exposure = value
        End Set
    End Property
End Class
