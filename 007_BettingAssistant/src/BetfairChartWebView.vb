Imports Microsoft.Web.WebView2.Core
Imports Microsoft.Web.WebView2.WinForms
Imports System.IO
Imports System.Threading

''' <summary>
''' A WebView2 control that loads the Betfair chart page and extracts canvas data.
''' </summary>
<CLSCompliant(False)> Public Class BetfairChartWebView
    Inherits WebView2

    Public currentSelecId As String
    Public currentMarketId As String
    Private exceptionCount As Integer
    ''' <summary>
    ''' Used to wait for initialisation completion before allowing navigation
    ''' </summary>
    Dim initialised As New ManualResetEvent(False)

    ''' <summary>
    ''' Raised when chart data has been loaded
    ''' </summary>
    ''' <param name="marketId">The market ID</param>
    ''' <param name="selecId">The selection ID</param>
    ''' <param name="json">The chart data</param>
    Public Shared Event chartDataLoaded(marketId As String, selecId As String, json As String)

    ''' <summary>
    ''' Raised when a chart image has been retrieved
    ''' </summary>
    ''' <param name="marketId">The market ID</param>
    ''' <param name="selecId">The selection ID</param>
    ''' <param name="chartImage">The image</param>
    Public Shared Event chartImageRetrieved(marketId As String, selecId As String, chartImage As Image)

    ''' <summary>
    ''' A timer used to poll for canvas image updates.
    ''' </summary>
    Private WithEvents imageUpdateTimer As New System.Windows.Forms.Timer()

    ''' <summary>
    ''' The number of images retrieved
    ''' </summary>
    Private imageUpdateCount As Integer

    ''' <summary>
    ''' Indicates whether the percentage button should be clicked to toggle between price and percentage.
    ''' </summary>
    Dim inverse As Boolean

    ''' <summary>
    ''' Initializes a new instance of the BetfairChartWebView control.
    ''' </summary>
    Public Sub New()
        ' init is Async Sub, so the constructor returns before WebView2 is ready. The initialised
        ' event gates navigation until setup finishes.
        init()
    End Sub

    Protected Overrides Sub Dispose(disposing As Boolean)
        Try
            imageUpdateTimer.Dispose()
            ' Unhooks the response handler before the base control is disposed. CoreWebView2 is
            ' Nothing if initialisation never completed.
            If IsNothing(MyBase.CoreWebView2) = False Then RemoveHandler MyBase.CoreWebView2.WebResourceResponseReceived, AddressOf WebResourceResponseReceived
        Catch ex As Exception

        End Try

        MyBase.Dispose(disposing)
    End Sub

    Private Sub BetfairChartWebView_CoreWebView2InitializationCompleted(sender As Object, e As CoreWebView2InitializationCompletedEventArgs) Handles MyBase.CoreWebView2InitializationCompleted
        setCookies()
    End Sub

    ''' <summary>
    ''' Sets cookies required for Betfair authentication
    ''' </summary>
    Private Sub setCookies()

        Try
            ' set live cookies
            Dim cookieManager = MyBase.CoreWebView2.CookieManager
            ' The exchange session token goes in the ssoid cookie for .graphs.betfair.com. This
            ' runs once per initialisation, so a later token change does not reach this control.
            Dim cookie As CoreWebView2Cookie = cookieManager.CreateCookie("ssoid", exchAPI.exchSessionToken, ".graphs.betfair.com", "/")
            ' Both cookies last seven days from the local time they were set.
            cookie.Expires = DateTime.Now.AddDays(7)
            cookieManager.AddOrUpdateCookie(cookie)

            ' set logged in
            Dim cookie2 As CoreWebView2Cookie = cookieManager.CreateCookie("loggedIn", "true", ".graphs.betfair.com", "/")
            cookie2.Expires = DateTime.Now.AddDays(7)
            cookieManager.AddOrUpdateCookie(cookie2)
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Starts a timer that periodically extracts the canvas image.
    ''' </summary>
    Private Sub startImageUpdateTimer()

        Try
            ' Poll for canvas image updates every 50ms for a few ticks
            imageUpdateTimer.Interval = 50
            ' Resetting the count lets every new chart response restart polling. That gives one
            ' immediate grab plus ticks 1 to 4, so five images over about 200ms, and the timer
            ' stops on tick 5 at about 250ms.
            imageUpdateCount = 0

            extractCanvasImage()
            imageUpdateTimer.Start()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub imageUpdateTimer_Tick(sender As Object, e As EventArgs) Handles imageUpdateTimer.Tick
        Try

            imageUpdateCount += 1
            If imageUpdateCount < 5 Then
                extractCanvasImage()
            Else
                imageUpdateTimer.Stop()
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' The flag is kept so NavigationCompleted can reapply the percentage view after each new chart
    ''' loads.
    ''' </summary>
    Public Sub setInverse(inverse_ As Boolean)
        inverse = inverse_
        clickPercentButton()
    End Sub

    ''' <summary>
    ''' Web messages are only logged. No chart handling depends on them.
    ''' </summary>
    Private Sub BetfairChartWebView_WebMessageReceived(sender As Object, e As CoreWebView2WebMessageReceivedEventArgs) Handles MyBase.WebMessageReceived

        ' log it
        logDiagnostic(Nothing, e.WebMessageAsJson, Nothing)
    End Sub

    ''' <summary>
    ''' Starts the initialization process.
    ''' </summary>
    Private Async Sub init()

        Try
            Await EnsureCoreWebView2Async(webView2Environment)

            ' Subscribe to the WebResourceResponseReceived event directly
            ' this gets triggered when a network request to betfair.com is made.
            AddHandler CoreWebView2.WebResourceResponseReceived, AddressOf WebResourceResponseReceived

            initialised.Set()
        Catch ex As Exception
            logDiagnostic(Nothing, $"Error initialising chart view: {ex.Message}")
            initialised.Set()
        End Try
    End Sub

    ''' <summary>
    ''' Shows a chart
    ''' </summary>
    ''' <param name="selecId">The selection ID</param>
    ''' <param name="marketId">The market ID.</param>
    Public Async Sub showChart(selecId As String, marketId As String)
        Try

            ' Only set the URL if it is different from the current one.
            If currentSelecId = selecId AndAlso currentMarketId = marketId Then Return

            ' The IDs are set before waiting, so responses are matched against the new market as
            ' soon as they arrive.
            currentSelecId = selecId
            currentMarketId = marketId

            ' Waiting on a pool thread keeps the UI thread free. init resumes on the UI thread to
            ' set this event, so blocking the UI thread here would never finish.
            Await Task.Run(Sub() initialised.WaitOne())

            CoreWebView2.Navigate($"https://graphs.betfair.com/1.{marketId}/{selecId}/0")
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Handles the response received from the WebView2 CoreWebView.
    ''' </summary>
    ''' <param name="sender">The event source.</param>
    ''' <param name="e">The event arguments containing request and response details.</param>
    ''' <remarks>This method reads the response content asynchronously and raises the data event.</remarks>
    Private Async Sub WebResourceResponseReceived(sender As Object, e As CoreWebView2WebResourceResponseReceivedEventArgs)
        Try
            ' Check if the URL contains "graphs.betfair.com" i. e.it is a graph request
            If e.Request.Uri.Contains("graphs.betfair.com") And e.Request.Uri.Contains(currentMarketId) Then
                ' Ensure the response is valid
                Dim url = e.Request.Uri
                ' Read the content of the response
                Dim reply As CoreWebView2WebResourceResponseView = e.Response
                If Not reply Is Nothing Then
                    ' get the image
                    If My.Settings.bfChartOwnDraw = False And My.Settings.bfUseChartImageUrl = False Then startImageUpdateTimer()

                    Dim contentStream As Stream = Await reply.GetContentAsync()
                    If Not contentStream Is Nothing Then
                        Using streamReader As New StreamReader(contentStream)
                            ' Read the content
                            Dim content As String = Await streamReader.ReadToEndAsync()

                            ' is the chart data?
                            If content.Contains("""points""") Then
                                ' raise the event
                                RaiseEvent chartDataLoaded(currentMarketId, currentSelecId, content)
                            End If
                        End Using
                        contentStream.Dispose()
                    End If
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Extracts the canvas image from the chart data.
    ''' </summary>
    Private Async Sub extractCanvasImage()
        Try

            ' Execute JavaScript to get canvas image data
            Dim script As String = $"
            (function() {{
                var canvas = document.querySelector('canvas');
                if (canvas) {{
                    return canvas.toDataURL('image/png');
                }} else {{
                    return null;
                }}
            }})();
        "

            Dim result As String = Await CoreWebView2.ExecuteScriptAsync(script)

            If Not String.IsNullOrEmpty(result) Then
                ' ExecuteScriptAsync returns JSON, so a JavaScript null arrives as the text null
                ' and a string arrives wrapped in double quotes.
                If result <> "null" Then
                    ' Remove quotes from result
                    result = result.Trim(Chr(34))
                    ' Convert data URL to image
                    Dim base64Data As String = result.Replace("data:image/png;base64,", "")
                    ' Malformed base64 throws here and is logged by the catch below.
                    Dim imageBytes As Byte() = Convert.FromBase64String(base64Data)

                    Using ms As New MemoryStream(imageBytes)
                        Using src As Image = Image.FromStream(ms)
                            Dim image As Image = New Bitmap(src)
                            RaiseEvent chartImageRetrieved(currentMarketId, currentSelecId, image)
                        End Using
                    End Using
                End If
            End If
        Catch ex As Exception
            logDiagnostic(Nothing, $"Error extracting canvas image: {ex.Message}")
        End Try
    End Sub

    ''' <summary>
    ''' Changes the chart time scale.
    ''' </summary>
    Public Async Sub changeTimeScale(timeScale As String)
        Try

            ' JavaScript to find and click the button
            Dim script As String = $"
    (function() {{
        function clickByText(text) {{
            console.log('Attempting to change time scale to: ' + text);
            const normalize = s => s.replace(/\s+/g, ' ').trim();
            const btns = Array.from(document.getElementsByTagName('button'));
            for (let btn of btns) {{
                console.log('Checking button: ' + btn.innerText);
                if (normalize(btn.innerText) === text) {{
                    console.log('Clicking button: ' + btn.innerText);
                    btn.click();
                    return true;
                }}
            }}
            console.log('Time scale button not found: ' + text);
            return false;
        }}
        return clickByText('{timeScale}');
    }})()
    "

            ' Before initialisation completes CoreWebView2 is Nothing, and the call returns
            ' without logging.
            If IsNothing(CoreWebView2) Then Return
            Dim result As String = Await CoreWebView2.ExecuteScriptAsync(script)
            logDiagnostic(Nothing, $"changeTimeScale result for '{timeScale}': {result}")
        Catch ex As Exception
            logDiagnostic(Nothing, $"Error changing time scale: {ex.Message}")
        End Try
    End Sub

    ''' <summary>
    ''' Clicks the percentage button to toggle between decimal odds and percentage.
    ''' </summary>
    Private Async Sub clickPercentButton()
        Try

            ' JavaScript to find and click the button based on its text content
            Dim percentText As String = "% Chance"
            ' inverse True clicks "% Chance" and False clicks "Price". The click picks a view
            ' rather than flipping the current one.
            If inverse = False Then percentText = "Price"
            Dim script As String = $"
        (function() {{
            function clickButtonByText(text) {{
                console.log('Attempting to click button: ' + text);
                const normalize = s => s.replace(/\s+/g, ' ').trim();
                const btns = Array.from(document.getElementsByTagName('button'));
                for (let btn of btns) {{
                    if (normalize(btn.innerText) === text) {{
                        console.log('Clicking button: ' + btn.innerText);
                        btn.click();
                        return true;
                    }}
                }}
                console.log('Button not found: ' + text);
                return false;
            }}
            // invoke the function
            return clickButtonByText('{percentText}');
        }})()
        "

            ' execute it
            Dim result As String = Await CoreWebView2.ExecuteScriptAsync(script)
            logDiagnostic(Nothing, $"clickPercentButton result for '{percentText}': {result}")
        Catch ex As Exception
            logDiagnostic(Nothing, $"Error clicking button: {ex.Message}")
        End Try
    End Sub

    ''' <summary>
    ''' Handles the completion of initial navigation to the chart page.
    ''' </summary>
    Private Async Sub BetfairChartWebView_NavigationCompleted(sender As Object, e As CoreWebView2NavigationCompletedEventArgs) Handles MyBase.NavigationCompleted

        ' Wait for the chart to fully load before interacting.
        If inverse = False Then Return

        Await Task.Run(Sub()
                           Thread.Sleep(500)
                       End Sub)

        clickPercentButton()
    End Sub
End Class
