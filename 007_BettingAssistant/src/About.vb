' About dialog: on load it darkens the title bar, briefly raises itself and shows the program
' version in its title; the link opens its own text via the shell and the button closes it. Errors
' are caught and ignored.
Option Strict Off
Option Explicit On

Imports System.Reflection
Public Class About

    ''' <summary>
    ''' The label's displayed text is passed straight to Process.Start, so it must be something the
    ''' shell can open; failures are swallowed.
    ''' </summary>
    Private Sub LinkLabel1_LinkClicked(sender As Object, e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked

        Try
            Dim psi As New ProcessStartInfo
            Process.Start(LinkLabel1.Text)
        Catch ex As Exception

        End Try


    End Sub

    Private Sub About_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load
        Try
            setWindowTitleDarkMode(Me.Handle)
            ' Turning TopMost on then off lifts the window above others once without pinning it.
            Me.TopMost = True
            Me.TopMost = False

            ' The selector is the constant 1, so only the first branch runs.
            Select Case 1
                Case 1
                    Me.Text = String.Format("Betting Assistant (Version {0})", programVersionBetfair)
                Case 2
                    Me.Text = String.Format("Betting Assistant for Betdaq (Version {0})", programVersionBetdaq)
                    'Stream the BMP image from a local file with Build Action set to Embedded Resource
                    Dim BMPStream As System.IO.Stream
                    ' Reads the logo from the executable's embedded resources, named by the app
                    ' namespace.
                    BMPStream = System.Reflection.Assembly.LoadFrom(System.Windows.Forms.Application.ExecutablePath).GetManifestResourceStream(appNameSpace & ".Betting_Assistant_Betdaq_Logo.bmp")
                    ToolStripContainer1.ContentPanel.BackgroundImage = System.Drawing.Image.FromStream(BMPStream)
                Case 3
                    Me.Text = String.Format("Betting Assistant for Matchbet (Version {0})", programVersionMatchbet)
                    'Stream the BMP image from a local file with Build Action set to Embedded Resource
                    Dim BMPStream As System.IO.Stream
                    BMPStream = System.Reflection.Assembly.LoadFrom(System.Windows.Forms.Application.ExecutablePath).GetManifestResourceStream(appNameSpace & ".Betting_Assistant_Betdaq_Logo.bmp")
                    ToolStripContainer1.ContentPanel.BackgroundImage = System.Drawing.Image.FromStream(BMPStream)
            End Select


        Catch ex As Exception

        End Try
    End Sub

    Private Sub Button1_Click(sender As System.Object, e As System.EventArgs) Handles Button1.Click

        Me.Close()

    End Sub

End Class
