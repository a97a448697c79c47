''' <summary>
''' Form that shows a locked snapshot of a shared log list as text lines, and comes to the front
''' once when it loads.
''' </summary>
Public Class RefreshLog

    Public Sub setLogText(log As ArrayList)

        ' Locking on SyncRoot keeps writers that share this lock from changing the list while it
        ' is copied.
        SyncLock log.SyncRoot
            Dim myarray() As String
            ReDim myarray(log.Count - 1)
            For i As Integer = 0 To log.Count - 1
                myarray(i) = log.Item(i).ToString
            Next i

            LogText.Lines = myarray
            ' Moves the caret to the start with nothing selected.
            LogText.Select(0, 0)
        End SyncLock
    End Sub

    Private Sub RefreshLog_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Switching TopMost on and then off raises the window once without keeping it above other
        ' windows.
        Me.TopMost = True
        Me.TopMost = False
    End Sub
End Class
