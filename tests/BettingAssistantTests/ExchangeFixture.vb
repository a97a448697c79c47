Imports Betting_Assistant
Imports ExchangeStandIn

''' <summary>
''' The exchange stand-in of a test, started on a free loopback port with a starting balance of
''' 1000, and the program's exchange layer pointed at it: exchAPI's base addresses, the cash-out
''' service's (the setting cashoutURL) and a session token that the stand-in issued. Disposing it
''' stops the stand-in and gives exchAPI its addresses and token back. A test class holds one as
''' a field, seeds its markets on it, and disposes it in its own Dispose.
''' </summary>
Public Class ExchangeFixture
    Inherits StandInExchange
    Implements IDisposable

    Private ReadOnly oldApiURL As String = exchAPI.apiURL
    Private ReadOnly oldAccountURL As String = exchAPI.accountURL
    Private ReadOnly oldToken As String = exchAPI.exchSessionToken
    Private ReadOnly oldCashoutURL As String = Betting_Assistant.My.MySettings.Default.cashoutURL

    Public Sub New()
        MyBase.New(1000)
        start()
        exchAPI.whichProxy = exchAPI.Proxies.betfair
        exchAPI.apiURL = baseAddress & "exchange/betting/rest/v1.0/"
        exchAPI.accountURL = baseAddress & "exchange/account/rest/v1.0/"
        exchAPI.exchSessionToken = newSession("tester")
        Betting_Assistant.My.MySettings.Default("cashoutURL") = baseAddress
    End Sub

    Public Shadows Sub Dispose() Implements IDisposable.Dispose
        [stop]()
        exchAPI.apiURL = oldApiURL
        exchAPI.accountURL = oldAccountURL
        exchAPI.exchSessionToken = oldToken
        Betting_Assistant.My.MySettings.Default("cashoutURL") = oldCashoutURL
    End Sub

End Class
