Imports Xunit

Public Class LiveStreamFormTests

    <Fact>
    Public Sub ShowVideoShowsTheFormWithItsTitleBar()
        Using form As New BetfairLiveStream.LiveStreamForm()
            form.showVideo(1.0, False, "1", "2", 7, "1.23")

            Assert.True(form.Visible)
            Assert.Contains(form.Controls.Find("CloseButton", True), Function(c) c.Visible)
        End Using
    End Sub
End Class
