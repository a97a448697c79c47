' Registers itself as an application-wide message filter as soon as it is constructed. It turns
' left-button down, left-button up, mouse-move and wheel messages into events before any control
' receives them. Every event reports the left button and one click, with the position taken from
' Cursor.Position in screen coordinates rather than from the message. Dispose removes the filter,
' and until it is called the filter stays registered with Application.
Imports System.Windows.Forms
Imports System.Drawing

Public Class ApplicationLevelMouseEvents
    Implements IDisposable, IMessageFilter

#Region "Constants"

    Private Const WM_LBUTTONUP As Integer = &H202
    Private Const WM_LBUTTONDOWN As Integer = &H201
    Private Const WM_MOUSEMOVE As Integer = &H200
    Private Const WM_MOUSEWHEEL As Integer = &H20A

#End Region

    Public Event MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
    Public Event MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
    Public Event MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
    Public Event MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs, wParam As IntPtr, lParam As IntPtr)


    Public Sub New()
        ''Add this form as a message filter
        Application.AddMessageFilter(Me)
    End Sub

    Public Function PreFilterMessage(ByRef m As Message) _
        As Boolean _
        Implements IMessageFilter.PreFilterMessage

        Select Case m.Msg
            Case WM_MOUSEMOVE
                RaiseEvent MouseMove(Me, New MouseEventArgs(Windows.Forms.MouseButtons.Left, 1,
                                                            Cursor.Position.X, Cursor.Position.Y, 0))
            Case WM_LBUTTONDOWN
                RaiseEvent MouseDown(Me, New MouseEventArgs(Windows.Forms.MouseButtons.Left, 1,
                                                            Cursor.Position.X, Cursor.Position.Y, 0))
            Case WM_LBUTTONUP
                RaiseEvent MouseUp(Me, New MouseEventArgs(Windows.Forms.MouseButtons.Left, 1,
                                                            Cursor.Position.X, Cursor.Position.Y, 0))
            Case WM_MOUSEWHEEL
                ' The MouseEventArgs delta is 0, so wheel handlers must read the rotation from the
                ' raw wParam, whose high word holds it for WM_MOUSEWHEEL.
                RaiseEvent MouseWheel(Me, New MouseEventArgs(Windows.Forms.MouseButtons.Left, 1,
                                                            Cursor.Position.X, Cursor.Position.Y, 0), m.WParam, m.LParam)
        End Select

        ' False for every message, so events are only observed and each message still reaches its
        ' target control.
        Return False

    End Function

#Region "IDisposable Support"

    Private disposedValue As Boolean = False        ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        ' Guards against removing the filter twice when Dispose is called again.
        If Not Me.disposedValue Then
            If disposing Then
                Windows.Forms.Application.RemoveMessageFilter(Me)
            End If
        End If
        ' Set even when disposing is False, so a later Dispose(True) will not remove the filter.
        Me.disposedValue = True
    End Sub


    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

#End Region

End Class
