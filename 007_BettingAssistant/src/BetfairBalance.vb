' Keeps the account balance, exposure and next discount in shared fields and shows them in the
' main form's status bar. updateBalance starts a background thread, and updateBalanceThread
' fetches funds through one shared BetfairAPI, retrying until the call succeeds. It then marshals
' updateDisplay onto the UI thread with MainForm.Invoke, and updateDisplay shows the live or
' historic figures depending on the selected tab. sync serialises fetches, while sync1 guards the
' running-thread count that drives refreshInProgress.
Imports System.Threading

Public Class BetfairBalance
    ''' <summary>
    ''' One client is shared by every refresh, and the sync lock limits its stopwatch and response
    ''' fields to one fetch at a time.
    ''' </summary>
    Private Shared bf As New BetfairAPI(False)
    Public Shared UKBalance As Decimal
    Public Shared UKExposure As Decimal
    Public Shared historicBalance As Decimal
    Public Shared historicExposure As Decimal
    Public Shared UKNextDiscount As Decimal
    Private Shared refreshInProgress As Boolean
    Private Shared sync As New Object
    Private Shared sync1 As New Object
    Private Shared updateBalanceThreadCount As Integer

    Public Shared Sub updateBalance(Optional ByVal autoRefresh As Boolean = False)
        Dim startThread As Boolean = True
        ' Automatic refreshes are skipped while another refresh is running; manual ones always
        ' start a thread.
        If autoRefresh = True AndAlso refreshInProgress = True Then startThread = False
        If startThread = True Then
            Dim getAccountFundsThread As New Thread(AddressOf updateBalanceThread)
            ' A background thread does not keep the process alive on exit, even while stuck in the
            ' retry loop.
            getAccountFundsThread.IsBackground = True
            getAccountFundsThread.Start()
        End If
    End Sub

    Public Shared Sub updateBalanceThread()
        Try
            SyncLock sync1
                updateBalanceThreadCount += 1
            End SyncLock

            ' A third overlapping thread gives up at once, and the Finally still removes the count
            ' it added.
            If updateBalanceThreadCount > 2 Then
                logDiagnostic(Nothing, "Too many update balance threads. Request ignored.")
                Return
            End If

            refreshInProgress = True
            ' Historic figures are cleared first, so they stay 0 when no test order stream exists.
            historicBalance = 0
            historicExposure = 0
            Dim accountFundsResp As GetAccountFundsResp
            SyncLock sync
                Dim retry As Boolean
                accountFundsResp = Nothing
                ' Retries every 5 seconds, with no limit, until getAccountFunds returns without
                ' throwing.
                Do
                    retry = False
                    Try
                        accountFundsResp = bf.getAccountFunds(False, 5000, True)
                    Catch ex As Exception
                        retry = True
                        Threading.Thread.Sleep(5000)
                    End Try
                Loop Until retry = False
                ' A response with a non-zero errorCode leaves the previous live figures in place.
                If accountFundsResp.errorCode = 0 Then
                    UKBalance = accountFundsResp.availBalance
                    UKExposure = accountFundsResp.exposure
                    UKNextDiscount = accountFundsResp.nextDiscount
                End If
                If Not IsNothing(exchAPI.bfOrderTestStream) Then
                    accountFundsResp = exchAPI.bfOrderTestStream.getHistoricBalance
                    historicBalance = accountFundsResp.availBalance
                    historicExposure = accountFundsResp.exposure
                End If
            End SyncLock
            Dim d = New updateDisplayDeleg(AddressOf updateDisplay)
            ' Status bar controls must be updated on the UI thread, hence the Invoke.
            MainForm.Invoke(d)
            Return
        Catch
        Finally
            SyncLock sync1
                updateBalanceThreadCount -= 1
                ' refreshInProgress stays true while any other update thread is still running.
                refreshInProgress = (updateBalanceThreadCount > 0)
            End SyncLock
        End Try
    End Sub

    Private Delegate Sub updateDisplayDeleg()

    Public Shared Sub updateDisplay()
        Try
            Dim balance, exposure As Decimal
            Dim tb As betfairTabPage = MainForm.TabControl1.SelectedTab
            If IsNothing(tb) Then Return
            ' A non-zero layout row selects a nested tab, e.g. row 2 uses TabControl2.TabPages(1).
            If tb.selectedLayoutRow <> 0 Then tb = tb.TabControl2.TabPages(tb.selectedLayoutRow - 1)
            If tb.historicMarket Then
                balance = historicBalance
                exposure = historicExposure
            Else
                balance = UKBalance
                exposure = UKExposure
            End If

            MainForm.statBar.Panels(0).Text = "Account balance: " & currencySymbol & Format(balance, "0.00")
            MainForm.statBar.Panels(1).Text = "Exposure: " & currencySymbol & Format(exposure, "0.00")
            ' A zero commission rate shows N/A instead of 0.00%.
            If tb.commissionRate <> 0 Then
                MainForm.statBar.Panels(2).Text = "Commission: " & Format(tb.commissionRate, "0.00") & "%"
            Else
                MainForm.statBar.Panels(2).Text = "Commission: N/A"
            End If
        Catch
        End Try
    End Sub
End Class
