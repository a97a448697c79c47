Public Class UpdateTransCount
    Dim reqResp, req As Object
    Dim tb As betfairTabPage
    Dim betDescription As String()
    Dim responseTime As Integer

    Sub New(reqResp_ As Object, req_ As Object, tb_ As betfairTabPage, betDescription_ As String(), responseTime_ As Integer)
        Me.reqResp = reqResp_
        Me.req = req_
        Me.tb = tb_
        Me.betDescription = betDescription_
        Me.responseTime = responseTime_
        ' Fields are assigned before the task starts, so the background update sees them, and the
        ' constructor returns without waiting for it.
        Task.Run(Sub()
                     Me.updateTransCount()
                 End Sub)
    End Sub
    Sub updateTransCount()
        ' Any exception from the update is discarded here.
        Try
            ' Locking the shared transCounter makes updates started by separate instances run one
            ' at a time.
            SyncLock transCounter
                transCounter.updateTransCount(reqResp, req, tb, betDescription, responseTime)
            End SyncLock
        Catch ex As Exception
        End Try
    End Sub
End Class
