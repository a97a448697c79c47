' Lets the Preferences form play the sound file whose path is entered in the suspend sound box
' when Button4 is clicked.
Option Strict Off
Option Explicit On

Imports Microsoft.VisualBasic
Imports Microsoft.Web.WebView2.Core
Imports Microsoft.Web.WebView2.WinForms
Imports System.Net.Http
Imports Newtonsoft
Imports Newtonsoft.Json

Partial Public Class Preferences
    Inherits System.Windows.Forms.Form

#Region "test"

    Private Sub Button4_Click(sender As Object, e As EventArgs) Handles Button4.Click
        ' Passes the text box contents exactly as currently typed, so the sound played matches the
        ' path shown on screen.
        PlayWav(suspendWAVfileInput.Text)
    End Sub

#End Region


End Class
