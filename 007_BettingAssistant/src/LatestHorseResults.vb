''' <summary>
''' On load, darkens the title bar, raises the form and shows a racing results web widget, reporting
''' any failure in a message box.
''' </summary>
Public Class LatestHorseResults

    Private Sub LatestHorseResults_Load(sender As Object, e As EventArgs) Handles Me.Load
        Try

            Module1.setWindowTitleDarkMode(Me.Handle)
            ' Switching TopMost on and then off brings the form to the front once without keeping
            ' it above other windows.
            Me.TopMost = True
            Me.TopMost = False

            Call WebControl1.EnsureCoreWebView2Async(Module1.webView2Environment)


            WebControl1.Source = New Uri("https://www.timeform.com/horse-racing/widget/latestresults")

        Catch ex As Exception
            MessageBox.Show(ex.Message, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
End Class
