''' <summary>
''' Menu item that polls a remote service for a broadcast message and, when a new one arrives, shows
''' its subject as flashing text; clicking it opens the body in a RaldadorMessageBox.
''' updateTimer_Elapsed fetches the message and hands display to setMessage through MainForm.Invoke,
''' so UI changes run on the form's thread. The fields message, subject and id carry data from the
''' fetch to the click handler.
''' </summary>
Public Class RaldadorMessage
    Inherits System.Windows.Forms.ToolStripMenuItem
    Private WithEvents updateTimer As New System.Timers.Timer
    Private raldador As New Global.BA_Launcher.raldador.Service1
    Private id As Long = -1
    Private message As String
    Private subject As String
    Private WithEvents flashTimer As New System.Windows.Forms.Timer
    Private flash As Boolean
    Private Sub messageReceived(ByVal msg As String)
        message = msg
        subject = "Test"
        Dim d As setMessageDeleg = AddressOf setMessage
        MainForm.Invoke(d)
    End Sub

    Private Sub updateTimer_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles updateTimer.Elapsed
        Try
            ' The first poll after a 10000 ms interval switches the timer to 1800000 ms, so later
            ' checks come every 30 minutes.
            If updateTimer.Interval = 10000 Then
                updateTimer.Interval = 1800000
            End If
            Dim contents() As String = raldador.getRaldadorMessage()
            If contents.Length = 3 Then
                ' Expects three fields: id, body and subject. Tracking id skips repeated polls of
                ' the same message, and only ids above the last dismissed one are shown. For
                ' example, with 5 stored, id 6 is shown and, after Cancel, becomes the stored
                ' value.
                If Val(contents(0)) <> id Then
                    id = Val(contents(0))
                    If id > My.Settings.lastRaldadorMessageId Then
                        ' Literal \n sequences in the body become Windows line breaks.
                        message = Replace(contents(1), "\n", vbCrLf)
                        subject = contents(2)
                        Dim d As setMessageDeleg = AddressOf setMessage
                        MainForm.Invoke(d)
                    End If
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub
    Private Delegate Sub setMessageDeleg()
    Private Sub setMessage()
        Try
            Me.Text = subject
            Me.Visible = True
            flashTimer.Interval = 1000
            flashTimer.Enabled = True
        Catch ex As Exception
        End Try
    End Sub

    Private Sub RaldadorMessage_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Click
        Try
            Dim tb As New RaldadorMessageBox
            flashTimer.Enabled = False
            flash = False
            Me.ResetForeColor()
            Me.Visible = False
            Me.Visible = True
            tb.setMessage(message)
            ' Only closing with Cancel records the id and hides the item; any other result leaves
            ' it showing.
            If tb.ShowDialog = Windows.Forms.DialogResult.Cancel Then
                My.Settings.lastRaldadorMessageId = id
                Me.Visible = False
            End If
            tb.Dispose()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub flashTimer_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles flashTimer.Tick
        Try
            flash = Not flash
            ' The text turns red on alternate ticks to flash; the item stays shown, so it can be
            ' clicked and the menu does not shift.
            If flash Then Me.ForeColor = Color.Red Else Me.ResetForeColor()
        Catch ex As Exception
        End Try
    End Sub
End Class
