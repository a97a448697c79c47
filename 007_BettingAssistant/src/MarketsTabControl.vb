''' <summary>
''' Tab control of the main form; each page is a market (betfairTabPage).
''' </summary>
Public Class MarketsTabControl
    Inherits TabControl

    Public Sub setSelectedTab(ByVal tp As TabPage)
        SelectedTab = tp
    End Sub

    ''' <summary>
    ''' Repaints the control from any thread.
    ''' </summary>
    Public Sub refreshFromThread()
        If InvokeRequired Then
            Invoke(New MethodInvoker(AddressOf Refresh))
        Else
            Refresh()
        End If
    End Sub
End Class
