''' <summary>
''' On load, passes its handle to setWindowTitleDarkMode and toggles TopMost to surface itself.
''' </summary>
Public Class BetfairStatus
    Private Sub BetfairStatus_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        setWindowTitleDarkMode(Me.Handle)
        Me.TopMost = True
        Me.TopMost = False
    End Sub
End Class
