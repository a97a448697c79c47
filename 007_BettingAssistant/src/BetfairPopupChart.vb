' Shows a chart page in an embedded WebView2 control and signs it in to the chart site by cookie.
' showChart starts WebView2 initialization with a shared environment and sets the page address;
' when initialization succeeds, the completion handler writes the login cookies. Errors during
' setup or cookie writing are reported in a message box instead of being thrown.
Imports System.Threading
Imports System.Threading.Tasks

Public Class BetfairPopupChart

    Private sessCookieSet As Boolean
    Private currencyCookieSet As Boolean

    Public Sub showChart(url As String, marketName As String)

        Try
            ' This continuation runs only if initialization faults, and on the form's
            ' synchronization context so the message box is shown from the UI thread.
            WebControl1.EnsureCoreWebView2Async(webView2Environment).ContinueWith(
                Sub(t) MessageBox.Show("Unable to open chart: " & t.Exception.GetBaseException().Message),
                CancellationToken.None, TaskContinuationOptions.OnlyOnFaulted, TaskScheduler.FromCurrentSynchronizationContext())
            WebControl1.Source = New Uri(url)
        Catch ex As Exception
            MessageBox.Show("Unable to open chart: " & ex.Message)
        End Try

    End Sub

    Private Sub setCookies()
        Try

            Dim cookieManager As Microsoft.Web.WebView2.Core.CoreWebView2CookieManager = WebControl1.CoreWebView2.CookieManager

            Dim sessCookie As Microsoft.Web.WebView2.Core.CoreWebView2Cookie
            ' Both cookies carry the exchange session token or flag for the graphs domain and
            ' expire seven days from now.
            sessCookie = cookieManager.CreateCookie("ssoid", exchAPI.exchSessionToken, ".graphs.betfair.com", "/")
            sessCookie.Expires = DateTime.Now.AddDays(7)
            cookieManager.AddOrUpdateCookie(sessCookie)

            Dim loggedInCookie As Microsoft.Web.WebView2.Core.CoreWebView2Cookie
            loggedInCookie = cookieManager.CreateCookie("loggedIn", "true", ".graphs.betfair.com", "/")
            loggedInCookie.Expires = DateTime.Now.AddDays(7)
            cookieManager.AddOrUpdateCookie(loggedInCookie)

        Catch ex As Exception
            MessageBox.Show("Unable to set chart login cookies: " & ex.Message)
        End Try
    End Sub

    Private Sub WebControl1_CoreWebView2InitializationCompleted(sender As Object, e As Microsoft.Web.WebView2.Core.CoreWebView2InitializationCompletedEventArgs) Handles WebControl1.CoreWebView2InitializationCompleted
        ' The cookie manager comes from CoreWebView2, which exists only after initialization
        ' succeeds.
        If e.IsSuccess Then setCookies()
    End Sub
End Class
