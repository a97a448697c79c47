''' <summary>
''' While the pointer is over a control, sends the mouse wheel messages of the application to that
''' control, so that it scrolls without having the focus. One control at a time: adding a filter
''' replaces the one before it.
''' </summary>
Public Class RedirectMessageFilter
    Implements IMessageFilter

    Private Const WM_MOUSEWHEEL As Integer = &H20A

    Private Shared filter As RedirectMessageFilter
    Private ReadOnly target As IntPtr

    Private Sub New(ByVal target As IntPtr)
        Me.target = target
    End Sub

    Public Shared Sub AddMessageFilter(ByVal handle As IntPtr)
        RemoveMessageFilter()
        filter = New RedirectMessageFilter(handle)
        Application.AddMessageFilter(filter)
    End Sub

    Public Shared Sub RemoveMessageFilter()
        If Not IsNothing(filter) Then
            Application.RemoveMessageFilter(filter)
            filter = Nothing
        End If
    End Sub

    ''' <summary>
    ''' A filter that changes the message's window has the message delivered to that window.
    ''' </summary>
    Public Function PreFilterMessage(ByRef m As Message) As Boolean Implements IMessageFilter.PreFilterMessage
        If m.Msg = WM_MOUSEWHEEL Then m.HWnd = target
        Return False
    End Function
End Class
