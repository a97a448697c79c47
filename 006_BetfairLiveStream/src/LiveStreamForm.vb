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


    Public Sub showVideo(ByVal zf As Double, ByVal sb As Boolean, ByVal eventId As String, ByVal parentId As String, ByVal eventTypeId As Integer, ByVal currentMarket As String)
        Me.Show()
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
