Imports Microsoft.Web.WebView2.Core

Public Class LiveStreamForm
    'the web browser for the streaming
    Private WithEvents webView2 As Microsoft.Web.WebView2.WinForms.WebView2

    Public Enum sportTypeEnum
        HorseRacing
        Greyhounds
        Tennis
        Cricket
        Soccer
        Other
    End Enum


    ''' <summary>
    ''' The address of an event's live video: {0} is the event, {1} its parent event and {2} its
    ''' sport (a sportTypeEnum name).
    ''' </summary>
    Public Shared videoAddressFormat As String = "https://live-video.exchange.example/video?eventId={0}&parentId={1}&sport={2}"

    ''' <summary>
    ''' Shows the live video of event eventId (of parent event parentId and event type
    ''' eventTypeId) at zoom factor zf, with scroll bars where sb is set, under the title of
    ''' market currentMarket.
    ''' </summary>
    Public Sub showVideo(ByVal zf As Double, ByVal sb As Boolean, ByVal eventId As String, ByVal parentId As String, ByVal eventTypeId As Integer, ByVal currentMarket As String)
        Me.Show()
        eventNameLabel.Text = currentMarket
        If IsNothing(webView2) Then
            webView2 = New Microsoft.Web.WebView2.WinForms.WebView2 With {.Name = "webView2", .Dock = DockStyle.Fill, .Margin = New Padding(0), .Visible = False}
            TableLayoutPanel1.Controls.Add(webView2, 0, 1)
        End If
        webView2.ZoomFactor = zf
        scrollBars = sb
        webView2.Source = New Uri(String.Format(videoAddressFormat, Uri.EscapeDataString(eventId), Uri.EscapeDataString(parentId), sportOf(eventTypeId).ToString))
    End Sub

    Private scrollBars As Boolean

    Private Shared Function sportOf(ByVal eventTypeId As Integer) As sportTypeEnum
        Select Case eventTypeId
            Case 7 : Return sportTypeEnum.HorseRacing
            Case 4339 : Return sportTypeEnum.Greyhounds
            Case 2 : Return sportTypeEnum.Tennis
            Case 4 : Return sportTypeEnum.Cricket
            Case 1 : Return sportTypeEnum.Soccer
            Case Else : Return sportTypeEnum.Other
        End Select
    End Function

    ''' <summary>
    ''' The browser shows once its core has started; without the WebView2 runtime it never does,
    ''' and the window keeps only its title bar.
    ''' </summary>
    Private Sub webView2_CoreWebView2InitializationCompleted(sender As Object, e As CoreWebView2InitializationCompletedEventArgs) Handles webView2.CoreWebView2InitializationCompleted
        webView2.Visible = e.IsSuccess
    End Sub

    ''' <summary>
    ''' Without scroll bars the page is shown cut to the window.
    ''' </summary>
    Private Sub webView2_NavigationCompleted(sender As Object, e As CoreWebView2NavigationCompletedEventArgs) Handles webView2.NavigationCompleted
        If Not scrollBars Then webView2.CoreWebView2.ExecuteScriptAsync("document.documentElement.style.overflow='hidden';")
    End Sub

    Private Sub CloseButton_Click(sender As Object, e As EventArgs) Handles CloseButton.Click
        Close()
    End Sub

    Private Sub PlusZoomLabel_Click(sender As Object, e As EventArgs) Handles PlusZoomLabel.Click
        If Not IsNothing(webView2) Then webView2.ZoomFactor += 0.1
    End Sub

    Private Sub MinusZoomLabel_Click(sender As Object, e As EventArgs) Handles MinusZoomLabel.Click
        If Not IsNothing(webView2) AndAlso webView2.ZoomFactor > 0.2 Then webView2.ZoomFactor -= 0.1
    End Sub
    ''' <summary>
    ''' Checks the form passed in, which need not be this one.
    ''' </summary>
    Public Function checkFormIsOnScreen(form As Form) As Boolean
        Dim screens() As Screen = Screen.AllScreens
        Dim formRectangle As New Rectangle(form.Left, form.Top, form.Width, form.Height)

        For Each scr As Screen In screens
            ' Any partial overlap counts, but WorkingArea excludes taskbars and docked toolbars,
            ' so a form lying only over a taskbar returns False.
            If scr.WorkingArea.IntersectsWith(formRectangle) Then
                Return True
            End If
        Next

        Return False
    End Function
End Class
