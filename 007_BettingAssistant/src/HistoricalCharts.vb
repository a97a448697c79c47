' Hosts a WebView2 browser that shows a chart page and keeps it on its start address: every other
' navigation is cancelled and reopened in a separate pop-up form. Load must run first. It awaits
' browser creation, attaches the new-window handler and sets the source. Each completed navigation
' then disables the context menu, and on the first one login cookies are written before a single
' reload. When the start address names the all-runners chart, a five-second timer pushes the tab
' page's historic tick time into the page script until the form closes. The pop-up variant saves
' its bounds to user settings and restores them.
Imports System.Threading
Imports Microsoft.Web.WebView2.Core

Public Class HistoricalCharts
    WithEvents web As New Microsoft.Web.WebView2.WinForms.WebView2
    ''' <summary>
    ''' Shared by every instance and read only when cookies are injected in web_NavigationCompleted.
    ''' </summary>
    Public Shared loginToken As String, vendorClientId As String
    ''' <summary>
    ''' Ensures cookies are injected at most once per form.
    ''' </summary>
    Dim loggedIn As Boolean
    Public startUrl As String = "https://www.raldador-software.co.uk/bfcharts"
    Public isChartsPopUp As Boolean
    Public historicMarkets As Boolean
    ''' <summary>
    ''' Supplies historicTickTime to the refresh timer and is cleared when the form closes.
    ''' </summary>
    Public tb As betfairTabPage
    WithEvents refreshTimer As New System.Windows.Forms.Timer
    ''' <summary>
    ''' When historicMarkets is set, WebView2 opens no window of its own and the link is navigated
    ''' here, where NavigationStarting diverts it to a pop-up; otherwise WebView2 opens the link in
    ''' its own window.
    ''' </summary>
    Private Sub web_NewWindowRequested(sender As Object, e As CoreWebView2NewWindowRequestedEventArgs)
        e.Handled = historicMarkets
        If historicMarkets Then web.CoreWebView2.Navigate(e.Uri)
    End Sub
    Private Sub web_NavigationStarting(ByVal sender As Object, ByVal e As Microsoft.Web.WebView2.Core.CoreWebView2NavigationStartingEventArgs) Handles web.NavigationStarting
        Try
            ' The start address, with or without a trailing slash, and about:blank may load. Any
            ' other address is cancelled here and shown in a pop-up owned by this form.
            If e.Uri <> startUrl And e.Uri <> startUrl & "/" And e.Uri <> "about:blank" Then
                e.Cancel = True
                Dim hcPopup As New HistoricalChartPopUp
                hcPopup.Owner = Me
                hcPopup.popUpUrl = e.Uri
                hcPopup.Show()
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub HistoricalCharts_ResizeEnd(sender As Object, e As EventArgs) Handles Me.ResizeEnd
        ' Only the pop-up variant saves its bounds, so these settings describe that window alone.
        If isChartsPopUp Then
            My.Settings.allBetfairChartsX = Me.Left
            My.Settings.allBetfairChartsY = Me.Top
            My.Settings.allBetfairChartsW = Me.Width
            My.Settings.allBetfairChartsH = Me.Height
        End If
    End Sub

    Private Sub HistoricalCharts_Closed(sender As Object, e As EventArgs) Handles Me.Closed
        Try
            ' InStr returns a position, and any nonzero value counts as True. This is the same
            ' test Load uses to start the timer.
            If InStr(startUrl, "historical_chart_all_runners") Then
                refreshTimer.Stop()
                refreshTimer.Dispose()
            End If
            tb = Nothing
            ' This handler was added with AddHandler in Load, not with Handles, so it must be
            ' removed by hand.
            RemoveHandler web.CoreWebView2.NewWindowRequested, AddressOf web_NewWindowRequested
        Catch ex As Exception

        End Try
    End Sub


    Private Sub refreshTimer_Tick(sender As Object, e As EventArgs) Handles refreshTimer.Tick
        Try
            ' The tick time is read as UK local time using the offset in force at that moment. For
            ' example, 15:00 in July has an offset of +1h, so it becomes 14:00 UTC before it is
            ' converted to Unix milliseconds for updateCharts.
            Dim tZone As TimeSpan = TimeZoneInfo.FindSystemTimeZoneById("GMT Standard Time").GetUtcOffset(tb.historicTickTime)
            Dim dtoNow = New DateTimeOffset(tb.historicTickTime, tZone)
            web.ExecuteScriptAsync("updateCharts(" & dtoNow.ToUnixTimeMilliseconds.ToString & ");")
        Catch ex As Exception

        End Try
    End Sub

    Private Async Sub HistoricalCharts_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            setWindowTitleDarkMode(Handle)

            web.Dock = DockStyle.Fill
            Controls.Add(web)
            ' CoreWebView2 is only available after this await, so the handler attachment and
            ' source assignment must follow it.
            Await web.EnsureCoreWebView2Async(Module1.webView2Environment)

            AddHandler web.CoreWebView2.NewWindowRequested, AddressOf web_NewWindowRequested
            web.Source = New Uri(startUrl)
            If isChartsPopUp Then
                Dim cachedX As Integer = Left, cachedY As Integer = Top, cachedW As Integer = Width, cachedH As Integer = Height
                ' The saved height is used as a flag. Zero means no bounds have been stored yet,
                ' so the designer bounds are kept.
                If My.Settings.allBetfairChartsH Then
                    Left = My.Settings.allBetfairChartsX
                    Top = My.Settings.allBetfairChartsY
                    Width = My.Settings.allBetfairChartsW
                    Height = My.Settings.allBetfairChartsH
                    ' If the restored bounds fall off-screen, the form's original bounds replace
                    ' the saved settings and are applied again.
                    If Not checkFormIsOnScreen(Me) Then
                        My.Settings.allBetfairChartsX = cachedX
                        My.Settings.allBetfairChartsY = cachedY
                        My.Settings.allBetfairChartsW = cachedW
                        My.Settings.allBetfairChartsH = cachedH
                        Left = My.Settings.allBetfairChartsX
                        Top = My.Settings.allBetfairChartsY
                        Width = My.Settings.allBetfairChartsW
                        Height = My.Settings.allBetfairChartsH
                    End If
                End If
            End If
            If InStr(startUrl, "historical_chart_all_runners") Then
                refreshTimer.Interval = 5000
                refreshTimer.Start()
            End If

        Catch ex As Exception

        End Try
    End Sub
    Private Async Sub web_NavigationCompleted(ByVal sender As Object, ByVal e As Microsoft.Web.WebView2.Core.CoreWebView2NavigationCompletedEventArgs) Handles web.NavigationCompleted
        web.CoreWebView2.Settings.AreDefaultContextMenusEnabled = False

        ' The script result is JSON-encoded, so the cookie string arrives quoted; InStr checks
        ' only that the name appears somewhere.
        Dim cookieValue As String = Await web.ExecuteScriptAsync("document.cookie;")
        If InStr(cookieValue, "sessionToken") Then
            loggedIn = True
        End If
        If loggedIn = False Then
            ' The flag is set before the awaits and the reload, so the reloaded page's
            ' NavigationCompleted does not inject the cookies again.
            loggedIn = True
            Await web.ExecuteScriptAsync("document.cookie='sessionToken=" & loginToken & "';")
            Await web.ExecuteScriptAsync("document.cookie='vendorClientId=" & vendorClientId & "';")
            ' The reload makes the page request run with the newly written session cookies.
            web.CoreWebView2.Reload()
        End If

    End Sub

End Class
