''' <summary>
''' Polls the exchange for cash-out amounts on subscribed markets and reports them through the
''' shared cashoutStatusChanged event. subscribe and unsubscribe hand their work to short background
''' threads that check availability with the exchange and add or remove entries in the shared
''' subdMarketIds dictionary, with every access made under subdMarketIdsSync. startMonitor runs
''' monitorTimerTick every five seconds. Each tick builds a comma-separated list of prefixed market
''' ids, asks the exchange for their amounts, and updates the stored status before raising the
''' event. A newly added market is polled at once rather than on the next tick, and stopMonitor
''' stops the timer and drops all subscriptions.
''' </summary>
Public Class CashoutMonitor
    Private Shared monitorTimer As Threading.Timer
    ''' <summary>
    ''' Counts the timer passes that get past the empty check, including the immediate single-market
    ''' poll from subscribeThread; it decides which markets a tick includes.
    ''' </summary>
    Private Shared tickCount As Long

#Region "Structures"

    ''' <summary>
    ''' Last known state of one subscribed market; cashoutActive is true whenever the last reported
    ''' amount was above zero.
    ''' </summary>
    Private Class CashoutStatus
        Public marketId As String
        Public cashoutActive As Boolean
        Public cashoutLevel As Decimal
    End Class

#End Region

#Region "Events"

    ''' <summary>
    ''' Subscribe to this to receive an update to 'cashoutStatus'.
    ''' </summary>
    ''' <param name="marketId"></param>
    ''' <param name="cashoutActive"></param>
    ''' <param name="cashoutLevel"></param>
    ''' <param name="cashoutAvailable">False if market doesn't support cashout.</param>
    ''' <remarks></remarks>
    Public Shared Event cashoutStatusChanged(marketId As String, cashoutActive As Boolean, cashoutLevel As Decimal, cashoutAvailable As Boolean)

#End Region

#Region "Globals"

    ''' <summary>
    ''' Subscribed markets, keyed by the id without the "1." prefix in the same form callers pass
    ''' it.
    ''' </summary>
    Private Shared subdMarketIds As New Dictionary(Of String, CashoutStatus)
    Private Shared subdMarketIdsSync As New Object
    Private Shared bfExch As New exchAPI

#End Region

#Region "Subroutines/Functions"
    ''' <summary>
    ''' Start market monitoring thread.
    ''' </summary>
    ''' <remarks></remarks>
    Public Shared Sub startMonitor()
        ' A due time of 0 makes the first tick run straight away, then every 5000 ms; passing
        ' Nothing as state marks these as regular polling ticks.
        monitorTimer = New Threading.Timer(AddressOf monitorTimerTick, Nothing, 0, 5000)
    End Sub
    ''' <summary>
    ''' Stop market monitoring thread.
    ''' </summary>
    ''' <remarks></remarks>
    Public Shared Sub stopMonitor()
        If monitorTimer IsNot Nothing Then monitorTimer.Dispose()
        monitorTimer = Nothing
        SyncLock subdMarketIdsSync
            subdMarketIds.Clear()
        End SyncLock
    End Sub

    Private Shared Sub monitorTimerTick(state As Object)
        SyncLock subdMarketIdsSync
            ' With nothing subscribed the tick returns before tickCount moves, so the four-tick
            ' cycle only advances while markets exist.
            If subdMarketIds.Count = 0 Then
                Return
            End If
        End SyncLock

        Dim mis As New Text.StringBuilder
        ' State is Nothing for timer ticks; subscribeThread passes a single market id so that only
        ' that market is polled.
        If IsNothing(state) Then
            SyncLock subdMarketIdsSync
                For Each cos In subdMarketIds.Values
                    ' Inactive markets are included only on every fourth tick (tickCount 0, 4, 8
                    ' and so on), which is about every 20 seconds at the 5000 ms period; markets
                    ' with cash-out active are included on every tick.
                    If (tickCount Mod 4 = 0 Or cos.cashoutActive) Then
                        If mis.Length > 0 Then mis.Append(",")
                        ' Ids are sent with a "1." prefix, so markets 123 and 456 give
                        ' "1.123,1.456".
                        mis.Append(String.Format("1.{0}", cos.marketId))
                    End If
                Next
            End SyncLock
        Else
            mis.Append(String.Format("1.{0}", state))
        End If
        tickCount += 1

        If mis.Length Then
            Dim res = bfExch.getCashoutAmount(mis.ToString)

            For Each r As KeyValuePair(Of String, Decimal) In res
                ' Strips the two-character prefix back off, so key "1.123" gives "123" to match
                ' the dictionary key.
                Dim cmi As String = r.Key.Substring(2)
                SyncLock subdMarketIdsSync
                    ' The market may have been unsubscribed while the exchange call ran, so its
                    ' status is updated only if it is still present; the event below is raised
                    ' either way.
                    If subdMarketIds.ContainsKey(cmi) Then
                        subdMarketIds(cmi).cashoutActive = r.Value > 0
                        subdMarketIds(cmi).cashoutLevel = r.Value
                    End If
                End SyncLock
                RaiseEvent cashoutStatusChanged(cmi, r.Value > 0, r.Value, True)
            Next
        End If
    End Sub
    ''' <summary>
    ''' Subscribe to receiving updated cashoutLevel when it changes.
    ''' </summary>
    ''' <param name="marketId"></param>
    ''' <remarks></remarks>
    Public Shared Sub subscribe(marketId As String)

        If Not IsNothing(marketId) Then
            Dim st As New Threading.Thread(Sub() subscribeThread(marketId))
            st.IsBackground = True
            st.Start()
        End If
    End Sub
    ''' <summary>
    ''' Subscribe to receiving updated cashoutLevel when it changes in seperate thread.
    ''' </summary>
    ''' <param name="marketId"></param>
    ''' <remarks></remarks>
    Private Shared Sub subscribeThread(marketId As String)
        If Not bfExch.isCashOutAvailable(String.Format("1.{0}", marketId)) Then
            ' Nothing becomes a zero Decimal level; cashoutAvailable False tells listeners the
            ' market has no cash-out, and the market is not added.
            RaiseEvent cashoutStatusChanged(marketId, False, Nothing, False)
            Return
        End If

        ' Listeners first get an inactive but available status, before the first poll returns.
        RaiseEvent cashoutStatusChanged(marketId, False, Nothing, True)
        SyncLock subdMarketIdsSync
            If Not subdMarketIds.ContainsKey(marketId) Then
                subdMarketIds.Add(marketId, New CashoutStatus With {.cashoutActive = False, .marketId = marketId, .cashoutLevel = Nothing})
                ' Polls the new market immediately; the lock is still held, so this poll and any
                ' events it raises finish before another subscribe or unsubscribe can touch the
                ' dictionary.
                monitorTimerTick(marketId)
            Else
                Dim cos As CashoutStatus = subdMarketIds(marketId)
                ' An already subscribed market is not polled again; the caller gets the stored
                ' status instead.
                RaiseEvent cashoutStatusChanged(marketId, cos.cashoutActive, cos.cashoutLevel, True)
            End If
        End SyncLock
    End Sub

    Private Shared Function checkMarketInUse(marketId As String, currentTab As betfairTabPage) As Boolean
        Dim result As Boolean = False
        Try
            Dim tg As New ArrayList
            ' Collects every top-level tab and each tab nested in its TabControl2 into one list.
            For Each r As betfairTabPage In mainForm.TabControl1.TabPages
                tg.Add(r)
                For Each i As betfairTabPage In r.TabControl2.TabPages
                    tg.Add(i)
                Next
            Next
            For Each i As betfairTabPage In tg
                ' Any other tab that still shows this market and is not closing keeps the market
                ' in use.
                If i.currentMarketId = marketId And Not i.closing And i IsNot currentTab Then result = True
            Next
        Catch ex As Exception
            'Do nothing.
        End Try
        ' Any error while walking the tabs leaves result False, so the market is then treated as
        ' unused.
        Return result
    End Function
    ''' <summary>
    ''' Unsubscribe market
    ''' </summary>
    ''' <param name="marketId">Market Id to unsubscribe.</param>
    ''' <remarks></remarks>
    Public Shared Sub unsubscribe(marketId As String, tb As betfairTabPage)

        If Not IsNothing(marketId) Then
            ' Subscriptions are keyed only by market id, so one is dropped only when no other open
            ' tab still uses that market.
            If Not checkMarketInUse(marketId, tb) Then
                Dim st As New Threading.Thread(Sub() unsubscribeThread(marketId))
                st.IsBackground = True
                st.Start()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Unsubscribe market in seperate thread.
    ''' </summary>
    ''' <param name="marketId">Market Id to unsubscribe.</param>
    ''' <remarks></remarks>
    Private Shared Sub unsubscribeThread(marketId As String)

        SyncLock subdMarketIdsSync
            If subdMarketIds.ContainsKey(marketId) Then
                subdMarketIds.Remove(marketId)
            End If
        End SyncLock
    End Sub
#End Region

End Class
