Imports Xunit

Public Class LiveStreamFormTests

    <Fact>
    Public Sub ShowVideoSendsItsBrowserToTheEventsVideoAndTheCloseButtonClosesTheForm()
        Dim form As New BetfairLiveStream.LiveStreamForm()
        form.showVideo(1.5, False, "28", "27", 4339, "Race 1")

        ' Find searches child controls too, and Single fails the test unless exactly one control
        ' has this name.
        Dim web As Microsoft.Web.WebView2.WinForms.WebView2 = CType(form.Controls.Find("webView2", True).Single, Microsoft.Web.WebView2.WinForms.WebView2)
        ' For these arguments the expected address fills videoAddressFormat with the two ids and
        ' "Greyhounds", in that order.
        Assert.Equal(String.Format(BetfairLiveStream.LiveStreamForm.videoAddressFormat, "28", "27", "Greyhounds"), web.Source.ToString)

        CType(form.Controls.Find("CloseButton", True).Single, Button).PerformClick()
        ' The form was never shown modally, so closing it through the button disposes it.
        Assert.True(form.IsDisposed)
    End Sub
End Class
