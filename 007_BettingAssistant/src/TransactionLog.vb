''' <summary>
''' The window of the transaction log (Main.transLogForm): one line a transaction, newest last.
''' </summary>
Public Class TransactionLog
    Inherits Form

    Private ReadOnly logList As New ListBox

    Public Sub New()
        Text = "Transaction log"
        Width = 800
        Height = 400
        logList.Dock = DockStyle.Fill
        logList.HorizontalScrollbar = True
        Controls.Add(logList)
    End Sub

    ''' <summary>
    ''' Appends one line to the log. Must be called on the UI thread.
    ''' </summary>
    Public Sub addEntry(entry As String)
        logList.Items.Add(entry)
        logList.TopIndex = logList.Items.Count - 1
    End Sub

    ''' <summary>
    ''' Closing only hides the window, so Main.transLogForm keeps the log.
    ''' </summary>
    Protected Overrides Sub OnFormClosing(e As FormClosingEventArgs)
        If e.CloseReason = CloseReason.UserClosing Then
            e.Cancel = True
            Hide()
        End If
        MyBase.OnFormClosing(e)
    End Sub
End Class
