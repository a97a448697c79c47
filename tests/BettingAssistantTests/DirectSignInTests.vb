Imports Betting_Assistant
Imports Xunit

''' <summary>
''' The direct sign-in of the start (exchAPI.login, as Main_Load calls it for the Direct Login tab)
''' against the exchange stand-in, which issues a session token for any user with a password and
''' answers no other request without one.
''' </summary>
Public Class DirectSignInTests
    Implements IDisposable

    Private ReadOnly exchange As New ExchangeFixture
    Private ReadOnly oldLoginURL As String = exchAPI.loginURL

    Public Sub New()
        exchAPI.loginURL = exchange.baseAddress & "api/login"
        exchAPI.exchSessionToken = ""
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        exchange.Dispose()
        exchAPI.loginURL = oldLoginURL
    End Sub

    <Fact>
    Public Sub good_credentials_give_a_session_that_the_exchange_accepts()
        Dim api As New exchAPI
        Assert.Equal("", api.getVendorClientId())

        Dim resp As LoginResp = api.login("alice", "secret")

        Assert.Equal(LoginErrorEnum.OK, resp.errorCode)
        Assert.NotEqual("", exchAPI.exchSessionToken)
        Assert.Equal("GBP", resp.currency)
        Assert.Contains("SUCCESS", BetfairLoginForm.loginResponseText)
        Assert.NotEqual("", api.getVendorClientId())
    End Sub

    <Fact>
    Public Sub an_empty_password_is_refused_with_the_exchanges_error()
        Dim resp As LoginResp = New exchAPI().login("alice", "")

        Assert.Equal(LoginErrorEnum.API_ERROR, resp.errorCode)
        Assert.Equal("INVALID_USERNAME_OR_PASSWORD", resp.errorString)
        Assert.Equal("", exchAPI.exchSessionToken)
    End Sub
End Class
