Imports System.IO
Imports RaldadorRecordIRemote

Partial Public Class Main

    ''' <summary>
    ''' The odds comparison site's meeting pages and their meeting names, at the same index, as
    ''' getOddsCheckerUrls reads them.
    ''' </summary>
    Public OCurls() As String
    Public OCraces() As String

    ''' <summary>
    ''' Gives the betting options panels of every tab their colours from the settings.
    ''' </summary>
    Public Sub setBettingOptionsBackColor()
        Try
            For Each tp As TabPage In TabControl1.TabPages
                setBettingOptionsColors(tp)
            Next
        Catch ex As Exception
            logDiagnostic(Nothing, ex.ToString, Nothing)
        End Try
    End Sub

    Private Sub setBettingOptionsColors(ByVal c As Control)
        For Each child As Control In c.Controls
            If TypeOf child Is BettingOptionsTabControl Then
                For Each page As TabPage In CType(child, BettingOptionsTabControl).TabPages
                    page.BackColor = My.Settings.bettingOptionsBackColor
                    page.ForeColor = My.Settings.bettingOptionsForeColor
                Next
                child.Invalidate()
            End If
            setBettingOptionsColors(child)
        Next
    End Sub

    ''' <summary>
    ''' Adds the market to the coupon of the selected tab, keeping the markets already there.
    ''' </summary>
    Public Sub addCouponMarket(ByVal nde As eventTreeNode, ByVal marketResp As GetMarketResp)
        Try
            If IsNothing(nde) Or IsNothing(TabControl1.SelectedTab) Then Exit Sub
            CType(TabControl1.SelectedTab, betfairTabPage).goMarket(nde, False, False, True, marketResp)
        Catch ex As Exception
            logDiagnostic(Nothing, "Error adding market to coupon:" & ex.ToString, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Works out fastestRefreshRate: the shortest refresh interval, in ms, of the open markets and
    ''' their coupon rows.
    ''' </summary>
    Public Sub getFastestRefreshRate()
        Dim fastest As Integer = Integer.MaxValue
        For Each tp As betfairTabPage In TabControl1.TabPages
            If tp.currentRefreshRate > 0 Then fastest = Math.Min(fastest, CInt(tp.currentRefreshRate * 1000))
            For Each sub1 As betfairTabPage In tp.TabControl2.TabPages
                If sub1.currentRefreshRate > 0 Then fastest = Math.Min(fastest, CInt(sub1.currentRefreshRate * 1000))
            Next
        Next
        If fastest <> Integer.MaxValue Then fastestRefreshRate = fastest
    End Sub

    ''' <summary>
    ''' Shows on the status bar how many requests went to the exchange in the last second, and
    ''' the delay the throttle put on the last one when there was any.
    ''' </summary>
    Public Sub updateRequestDisplay(ByVal delay As Integer, ByVal lastSecCount As Integer)
        Try
            If InvokeRequired Then
                BeginInvoke(Sub() updateRequestDisplay(delay, lastSecCount))
                Exit Sub
            End If
            ReqCounterPanel.Text = "Req:" & lastSecCount.ToString & If(delay > 0, " (" & delay.ToString & " ms)", "")
            statBar.Invalidate()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' A tab's quick pick list lost items: with retained lists, the number of tabs whose list
    ''' still has markets is saved for the next start (autoLoadMarkets reads it).
    ''' </summary>
    Public Sub quickPickItemsDeleted()
        Try
            If Not My.Settings.retainQuickPickList Then Exit Sub
            Dim count As Integer = 0
            For Each tp As betfairTabPage In TabControl1.TabPages
                If tp.quickPickList.Items.Count > 0 Then count += 1
            Next
            Dim filename As String = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\Raldador Software\BA_QuickPickListTabCount_" & currentProfile & ".txt"
            File.WriteAllText(filename, count.ToString & vbCrLf)
        Catch ex As Exception
            logDiagnostic(Nothing, "Error saving quick pick tab count:" & ex.ToString, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Asks the vendor service whether the customer is registered and until when the subscription
    ''' and the market replay subscription run, and sets registered, daysLeft, subexpired,
    ''' historicalDataSubExpired and historicalSubDaysLeft. The expiry reply is one date or two,
    ''' separated by "|" (subscription, market replay). A reply that cannot be read leaves the
    ''' customer unregistered and expired, with daysLeft -1; showErrors reports it.
    ''' </summary>
    Public Sub checkRegistration(ByVal vendorClientId As String, ByVal showErrors As Boolean)
        registered = False
        daysLeft = -1
        subexpired = True
        historicalDataSubExpired = True
        historicalSubDaysLeft = 0
        Try
            Dim reg As String = Trim(raldador.checkBetfairRegistration2(vendorClientId))
            registered = (UCase(reg) = "TRUE" Or UCase(reg) = "Y" Or reg = "1")
            Dim expiries() As String = Split(Trim(raldador.getBetfairExpiry(vendorClientId)), "|")
            Dim expiry As Date
            If Date.TryParse(expiries(0), System.Globalization.CultureInfo.InvariantCulture, System.Globalization.DateTimeStyles.None, expiry) Then
                daysLeft = Math.Max(0, CInt((expiry.Date - Today).TotalDays))
                subexpired = expiry.Date < Today
            End If
            If expiries.Length > 1 AndAlso Date.TryParse(expiries(1), System.Globalization.CultureInfo.InvariantCulture, System.Globalization.DateTimeStyles.None, expiry) Then
                historicalSubDaysLeft = Math.Max(0, CInt((expiry.Date - Today).TotalDays))
                historicalDataSubExpired = expiry.Date < Today
            End If
        Catch ex As Exception
            logDiagnostic(Nothing, "Error checking registration:" & ex.ToString, Nothing)
            If showErrors Then MsgBox("Cannot fetch subscription information.", MsgBoxStyle.SystemModal)
        End Try
    End Sub

    ''' <summary>
    ''' Switches the tab's tick offset off, keeping its value in savedTickOffset, or back on at
    ''' the kept value.
    ''' </summary>
    Private Sub toggleTickOffset(ByVal tb As betfairTabPage)
        If tb.tickOffset.Value <> 0 Then
            tb.savedTickOffset = CInt(tb.tickOffset.Value)
            tb.tickOffset.Value = 0
            tb.updateActionLabel("Tick offset off", Color.White)
        ElseIf tb.savedTickOffset <> 0 Then
            tb.tickOffset.Value = tb.savedTickOffset
            tb.updateActionLabel("Tick offset on: " & tb.savedTickOffset.ToString, Color.White)
        End If
    End Sub

    ''' <summary>
    ''' Switches the tab's stop loss on or off.
    ''' </summary>
    Private Sub toggleStopLoss(ByVal tb As betfairTabPage)
        tb.stopLossOptionsPanel.StopLossEnabled.Checked = Not tb.stopLossOptionsPanel.StopLossEnabled.Checked
        tb.updateActionLabel("Stop loss " & If(tb.stopLossOptionsPanel.StopLossEnabled.Checked, "on", "off"), Color.White)
    End Sub

    ''' <summary>
    ''' The screen recorder's remoting object, found with its process by findRaldadorRecordProcess.
    ''' </summary>
    Private raldadorRecord As IRaldadorRecord

    ''' <summary>
    ''' Finds the running screen recorder on its IPC channel and its process; both stay Nothing
    ''' when it does not answer.
    ''' </summary>
    Private Sub findRaldadorRecordProcess()
        Try
            raldadorRecord = CType(Activator.GetObject(GetType(IRaldadorRecord), "ipc://raldador_record_server/RaldadorRecord"), IRaldadorRecord)
            raldadorRecordProcess = Process.GetProcessById(raldadorRecord.processId)
        Catch ex As Exception
            raldadorRecord = Nothing
            raldadorRecordProcess = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Hands a recording command to the screen recorder: a recording of the window at x1, y1
    ''' (width1 by height1) on screen1 into file1, and of the second window into file2 when it is
    ''' given, for at most limit minutes; a stop when file1 is empty. While a recording runs,
    ''' raldadorRecordTimer watches the recorder. False when the recorder is not running or does
    ''' not take the command.
    ''' </summary>
    Private Function startScreenRecording(ByVal file1 As String, ByVal file2 As String, ByVal x1 As Integer, ByVal y1 As Integer, ByVal width1 As Integer, ByVal height1 As Integer,
                                          ByVal x2 As Integer, ByVal y2 As Integer, ByVal width2 As Integer, ByVal height2 As Integer, ByVal limit As Integer, ByVal screen1 As String, ByVal screen2 As String) As Boolean
        Try
            If IsNothing(raldadorRecordProcess) OrElse raldadorRecordProcess.HasExited Then Return False
            raldadorRecordTimer.Stop()
            logDiagnostic(Nothing, "Screen recording command: " & If(file1 = "", "stop", String.Join("|", file1, screen1, x1, y1, width1, height1, file2, limit)), Nothing)
            If file1 = "" Then Return raldadorRecord.stopRecording()
            If Not raldadorRecord.startRecording(file1, screen1, x1, y1, width1, height1, file2, screen2, x2, y2, width2, height2, limit) Then Return False
            raldadorRecordTimer.Interval = 1000
            raldadorRecordTimer.Start()
            Return True
        Catch ex As Exception
            logDiagnostic(Nothing, "Error sending screen recording command:" & ex.ToString, Nothing)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Once the recorder has ended the recording by itself (at its length limit) or has closed,
    ''' the record key starts a new recording again.
    ''' </summary>
    Private Sub raldadorRecordTimer_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles raldadorRecordTimer.Tick
        Dim stillRecording As Boolean
        Try
            stillRecording = Not raldadorRecordProcess.HasExited AndAlso raldadorRecord.recording
        Catch ex As Exception
        End Try
        If stillRecording Then Exit Sub
        raldadorRecordTimer.Stop()
        screenRecordingActive = False
        logDiagnostic(Nothing, "Screen recording ended by the recorder.", Nothing)
    End Sub

End Class
