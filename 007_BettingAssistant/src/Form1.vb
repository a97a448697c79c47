' Shows the Betfair website in a WebView2 browser that fills the form. On load, the form checks
' for the WebView2 runtime. If it is absent, the form runs the setup program shipped beside the
' executable and blocks until it exits, then loads the page.
Imports Microsoft.Web.WebView2.Core
Imports Microsoft.Web.WebView2.WinForms
Public Class Form1
    Private WithEvents webV As New WebView2
    Private Sub Form1_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            If Not webView2Installed() Then
                Using proc As Process = Process.Start(New ProcessStartInfo() With {.FileName = Application.StartupPath & "\MicrosoftEdgeWebview2Setup.exe"})
                    Try
                        ' WaitForInputIdle throws InvalidOperationException when the installer has
                        ' no message loop. That exception is ignored so WaitForExit still runs.
                        proc.WaitForInputIdle()
                    Catch idleEx As InvalidOperationException
                    End Try
                    proc.WaitForExit()
                End Using
                loadBetfair()
            Else
                loadBetfair()
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub
    Private Sub loadBetfair()
        Try
            webV.Dock = DockStyle.Fill
            Me.Controls.Add(webV)
            webV.Source = New Uri("https://www.betfair.com")
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub

    Private Function webView2Installed() As Boolean
        Try
            ' GetAvailableBrowserVersionString throws when no runtime is found, so any exception
            ' here is read as not installed.
            Dim browserVersion As String = CoreWebView2Environment.GetAvailableBrowserVersionString()
        Catch ex As Exception
            Return False
        End Try
        Return True
    End Function
End Class
