''' <summary>
''' Opens the appNameSpace announcement page in a browser when the link is clicked, then closes
''' itself.
''' </summary>
Public Class Survey

    Private Sub LinkLabel1_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked

        System.Diagnostics.Process.Start("http://www.vendor.example/" + appNameSpace + "/announcement.htm")
        Me.Close()
    End Sub
End Class
