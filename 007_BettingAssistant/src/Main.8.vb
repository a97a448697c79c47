Imports System.IO
Imports System.Runtime.Remoting
Imports System.Runtime.Remoting.Channels
Imports System.Runtime.Remoting.Channels.Ipc

''' <summary>
''' The main window's start, its closing, and the handlers of its tabs, timers, status bars and
''' menu items.
''' </summary>
Partial Public Class Main

#Region "Start and closing"

    ''' <summary>
    ''' The program's start after the splash: the logs, the sign-in, the subscription check, the
    ''' automation servers, the market tree, the first tab and the timers. Without a sign-in, or
    ''' with a subscription that is not in force, the window closes again; so it does when the
    ''' start fails before the subscription check has passed.
    ''' </summary>
    Private Sub Main_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim checkPassed As Boolean = False
        Try
            MyScale = GetScaleFactorFor1080p()
            appIcon = Me.Icon
            lastAPIRequestUpdateSW = Stopwatch.StartNew
            createLogFiles()
            logDiagnostic(Nothing, "Program started. Version " & programVersion, Nothing)

            AddHandler Application.ThreadException, AddressOf Application_ThreadException
            ' A refused direct sign-in shows its error and the sign-in form again.
            Dim login As BetfairLoginForm
            Dim loginResp As LoginResp = Nothing
            Do
                login = New BetfairLoginForm
                login.autoProfile = autoProfile
                login.ShowDialog()
                If Not login.loginSuccess Then
                    logDiagnostic(Nothing, "Sign-in cancelled.", Nothing)
                    closeProgram()
                    Exit Sub
                End If
                If Trim(login.ProfileCombo.Text) <> "" AndAlso login.ProfileCombo.Text <> currentProfile Then
                    currentProfile = login.ProfileCombo.Text
                    My.Settings.Reload()
                End If
                exchAPI.enableNewZealandAPI()
                If Not login.directLogin Then
                    ' The page sign-in hands over the session's token.
                    exchAPI.exchSessionToken = If(login.productToken, "")
                    Exit Do
                End If
                loginResp = bfExch.login(login.username, login.password)
                If loginResp.errorCode = LoginErrorEnum.OK Then Exit Do
                logDiagnostic(Nothing, "Sign-in refused: " & loginResp.errorString, Nothing)
                MsgBox("Login failed: " & loginResp.errorString, MsgBoxStyle.Exclamation Or MsgBoxStyle.SystemModal)
                login.Dispose()
            Loop
            appMutex = New Threading.Mutex(False, "Local\" & mutexName & "_" & currentProfile)
            userName = login.username
            login.Dispose()

            Dim vendorClientId As String = "GRUSSBA" & bfExch.getVendorClientId
            checkRegistration(vendorClientId, False)
            If subexpired Or Not registered Then
                Dim f As New Subscription
                f.ShowDialog()
                f.Dispose()
                closeProgram()
                Exit Sub
            End If
            checkPassed = True

            applyPreferenceValues()
            setSessionCurrency(If(IsNothing(loginResp), bfExch.getAccountCurrency(), loginResp.currency), exchAPI.getCurrencyRates())
            HistoricalCharts.loginToken = exchAPI.exchSessionToken
            HistoricalCharts.vendorClientId = vendorClientId
            startServers()

            selectMarketTreeFrm = New SelectMarketTreeForm
            selectMarketTreeFrm.Owner = Me
            selectMarketTreeFrm.Show()
            positionMarketTreeForm()
            selectMarketTreeFrm.selectMarketTree.listMarkets(True)

            TabControl1.TabPages.Add(New betfairTabPage(False, Nothing, 0, 0))
            If My.Settings.defaultInterface = 1 Then CType(TabControl1.SelectedTab, betfairTabPage).switchInterfaceClicked(False)
            setBettingOptionsBackColor()
            statBar.scaleStatusBar()

            CashoutMonitor.startMonitor()
            BetfairBalance.updateBalance(False)

            autoRefreshBalanceTimer.Interval = 60000
            autoRefreshBalanceTimer.Start()
            checkNewHourTimer.Interval = 1000
            checkNewHourTimer.Start()
            updateTransCountTimer.Interval = 1000
            updateTransCountTimer.Start()
            staggerRequestTimer.Interval = 1000
            staggerRequestTimer.Start()

            Dim t As New Threading.Thread(AddressOf checkMessages)
            t.IsBackground = True
            t.Start()

            autoLoadMarkets()
            autoStartUpOperationsRan = True
        Catch ex As Exception
            logDiagnostic(Nothing, "Error starting the main window:" & ex.ToString, Nothing)
            If Not checkPassed Then closeProgram()
        End Try
    End Sub

    ''' <summary>
    ''' Errors raised while the window's messages are handled (such as a browser control that
    ''' cannot paint on this host) go to the diagnostic log; the program goes on.
    ''' </summary>
    Private Sub Application_ThreadException(ByVal sender As Object, ByVal e As Threading.ThreadExceptionEventArgs)
        logDiagnostic(Nothing, "Unhandled error:" & e.Exception.ToString, Nothing)
    End Sub

    ''' <summary>
    ''' Marks the start as ended: the window closes once it shows, without saving the settings.
    ''' </summary>
    Private Sub closeProgram()
        closeSilently = True
    End Sub

    ''' <summary>
    ''' A start that ended in closeProgram closes the window as soon as it shows.
    ''' </summary>
    Private Sub Main_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        If closeSilently Then Close()
    End Sub

    ''' <summary>
    ''' The exchange's price and order streams, which follow the stream settings again when the
    ''' preferences change; and the automation servers: the remoting object on its IPC channel,
    ''' and the pipe servers of the COM-style clients (raldador_com_server_{port}) and of the API
    ''' clients (raldador_api_server_{port}).
    ''' </summary>
    Private Sub startServers()
        Try
            exchAPI.bfStream = New PricesStream
            exchAPI.bfOrderStream = New BetfairOrderStream
            exchAPI.bfOrderTestStream = New BetfairOrderStream
            exchAPI.bfStream.start()
            exchAPI.bfOrderStream.start()
            AddHandler Preferences.preferencesChanged, AddressOf exchAPI.bfStream.start
            AddHandler Preferences.preferencesChanged, AddressOf exchAPI.bfOrderStream.start
            server = New RemoteLibRemoting
            serverRemoting = server
            newServer = New RemoteLibNew
            comServer = New ComRemoteLib
            apiServer = New APIRemoteLib
        Catch ex As Exception
            logDiagnostic(Nothing, "Error starting the automation servers:" & ex.ToString, Nothing)
        End Try
        Try
            ipcCh = New IpcChannel(String.Format("raldador_remoting_server_{0}", My.Settings.comPort))
            ChannelServices.RegisterChannel(ipcCh, False)
            RemotingServices.Marshal(server, "RemoteLib", GetType(IRemoteLib.IRemoteLib))
        Catch ex As Exception
            ipcCh = Nothing
            logDiagnostic(Nothing, "Error registering the remoting channel:" & ex.ToString, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Saves the settings and the quick pick tab count, and stops the timers, the tabs, the
    ''' cash out monitor, the price and order streams and the remoting channel.
    ''' </summary>
    Private Sub Main_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing
        Try
            autoRefreshBalanceTimer.Stop()
            checkNewHourTimer.Stop()
            staggerRequestTimer.Stop()
            testTimer.Stop()
            updateTransCountTimer.Stop()
            raldadorRecordTimer.Stop()
            If Not closeSilently Then quickPickItemsDeleted()
            CashoutMonitor.stopMonitor()
            If Not IsNothing(exchAPI.bfStream) Then exchAPI.bfStream.stop()
            If Not IsNothing(exchAPI.bfOrderStream) Then exchAPI.bfOrderStream.stop()
            For Each tp As betfairTabPage In TabControl1.TabPages.OfType(Of betfairTabPage).ToArray
                tp.closeMarket()
            Next
            If Not IsNothing(ipcCh) Then
                RemotingServices.Disconnect(server)
                ChannelServices.UnregisterChannel(ipcCh)
                ipcCh = Nothing
            End If
            If Not closeSilently Then My.Settings.Save()
        Catch ex As Exception
            logDiagnostic(Nothing, "Error closing the main window:" & ex.ToString, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Lets go of the keyboard filter, the profile's mutex and this copy's instance slot.
    ''' </summary>
    Private Sub Main_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Closed
        Try
            globalKeyEvents.Dispose()
            If Not IsNothing(appMutex) Then appMutex.Close()
            If Not IsNothing(instanceCountSemaphore) Then instanceCountSemaphore.Release()
            Trace.Flush()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' The market tree and the grids of the selected tab fill the new size.
    ''' </summary>
    Private Sub Main_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        Try
            If WindowState = FormWindowState.Minimized Then Exit Sub
            positionMarketTreeForm()
            If TabControl1.TabCount = 0 Then Exit Sub
            CType(TabControl1.SelectedTab, betfairTabPage).resizeTableLayout()
            statBar.Invalidate()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' The market tree stands over the place the selected tab keeps for it in its left panel
    ''' (selectMarketBottomPanel1, above the quick pick list), and moves with the window and
    ''' with that place.
    ''' </summary>
    Private Sub positionMarketTreeForm()
        If IsNothing(selectMarketTreeFrm) OrElse selectMarketTreeFrm.IsDisposed OrElse IsNothing(selectedTabPage) Then Exit Sub
        Dim place As Panel = selectedTabPage.selectMarketBottomPanel1
        selectMarketTreeFrm.Bounds = place.RectangleToScreen(place.ClientRectangle)
    End Sub

    Private Sub marketTreePlace_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        positionMarketTreeForm()
    End Sub

    ''' <summary>
    ''' A window moved off every screen comes back to the primary screen; the market tree follows.
    ''' </summary>
    Private Sub Main_LocationChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.LocationChanged
        Try
            If WindowState = FormWindowState.Normal AndAlso Not checkFormIsOnScreen(Me) Then Location = Screen.PrimaryScreen.WorkingArea.Location
            positionMarketTreeForm()
        Catch ex As Exception
        End Try
    End Sub

#End Region

#Region "Tabs, timers and status bars"

    ''' <summary>
    ''' The selected tab, or Nothing when there is none.
    ''' </summary>
    Private ReadOnly Property selectedTabPage As betfairTabPage
        Get
            Return TryCast(TabControl1.SelectedTab, betfairTabPage)
        End Get
    End Property

    Private Sub TabControl1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TabControl1.Click
        If Not IsNothing(selectedTabPage) Then selectedTabPage.positionMarketTree()
    End Sub

    ''' <summary>
    ''' A new or closed tab: the refresh rates and the saved tab count follow, and the market tree
    ''' follows the place a new tab keeps for it.
    ''' </summary>
    Private Sub TabControl1_ControlAdded(ByVal sender As Object, ByVal e As ControlEventArgs) Handles TabControl1.ControlAdded
        Try
            If TypeOf e.Control Is betfairTabPage Then AddHandler CType(e.Control, betfairTabPage).selectMarketBottomPanel1.SizeChanged, AddressOf marketTreePlace_SizeChanged
            getFastestRefreshRate()
            setBettingOptionsBackColor()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub TabControl1_ControlRemoved(ByVal sender As Object, ByVal e As ControlEventArgs) Handles TabControl1.ControlRemoved
        Try
            getFastestRefreshRate()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' The status bar shows the figures of the selected tab, the menu its options, and the market
    ''' tree stands in its place once the tab is laid out (a first tab is selected while it is added).
    ''' </summary>
    Private Sub TabControl1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TabControl1.SelectedIndexChanged
        Try
            Dim tb As betfairTabPage = selectedTabPage
            If IsNothing(tb) Then Exit Sub
            BetfairBalance.updateDisplay()
            tb.showTickOffsetInStatusBar()
            StatusBarPanel5.Text = If(tb.stopLossOptionsPanel.stopLoss <> 0, "Stop loss: " & tb.stopLossOptionsPanel.stopLoss, "Stop loss: off")
            tb.positionMarketTree()
            MenuItem41.Checked = (tb.betfairInterfaceType = 0)
            MenuItem42.Checked = (tb.betfairInterfaceType = 1)
            BeginInvoke(New MethodInvoker(AddressOf positionMarketTreeForm))
        Catch ex As Exception
        End Try
    End Sub

    Private Sub autoRefreshBalanceTimer_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles autoRefreshBalanceTimer.Tick
        If autoRefreshBalance Then BetfairBalance.updateBalance(True)
    End Sub

    ''' <summary>
    ''' At each new hour the balance and the hour's transaction count are read again.
    ''' </summary>
    Private Sub checkNewHourTimer_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles checkNewHourTimer.Tick
        If Now.Minute = 0 Then
            If Not newHour Then
                newHour = True
                BetfairBalance.updateBalance(True)
                updateTransCountTimer_Tick(Nothing, Nothing)
            End If
        Else
            newHour = False
        End If
    End Sub

    ''' <summary>
    ''' Keeps the request counter on the status bar and the shared fastest refresh rate up to
    ''' date.
    ''' </summary>
    Private Sub staggerRequestTimer_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles staggerRequestTimer.Tick
        Try
            getFastestRefreshRate()
            updateRequestDisplay(0, reqCounter.lastSecExcessCount)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' The transaction count of the last hour, on the status bar and to listeners.
    ''' </summary>
    Private Sub updateTransCountTimer_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles updateTransCountTimer.Tick
        Dim count As Integer = transCounter.currentTransCount
        If count <> transCount Or TransCounterPanel.Text <> "Trans:" & count.ToString Then
            transCount = count
            TransCounterPanel.Text = "Trans:" & count.ToString
            statBar.Invalidate()
            RaiseEvent transCountUpdated(count)
        End If
    End Sub

    ''' <summary>
    ''' Releasing Alt puts the grid's price arrows back, as pressing it reversed them.
    ''' </summary>
    Private Sub globalKeyEvents_keyUp(ByVal keyCode As Integer) Handles globalKeyEvents.keyUp
        Try
            If exchAPI.exchSessionToken = "" Then Exit Sub
            If keyCode = Keys.Menu And My.Settings.gridAltReverseOdds Then
                Dim thisTab As betfairTabPage = TabControl1.SelectedTab
                If thisTab.TabControl2.TabCount <> 0 AndAlso thisTab.selectedLayoutRow <> 0 Then
                    thisTab = thisTab.TabControl2.TabPages(thisTab.selectedLayoutRow - 1)
                End If
                If thisTab.betfairInterfaceType = 0 Then thisTab.gridInterface.refreshCells()
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' A click on the balance or exposure reads the account's figures again; on the sound panel
    ''' it switches the selected tab's sound notifications.
    ''' </summary>
    Private Sub statBar_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles statBar.Click
        Try
            Dim p As Point = statBar.PointToClient(Cursor.Position)
            Dim left As Integer = 0
            For Each panel As StatusBarPanel In statBar.Panels
                If p.X >= left And p.X < left + panel.Width Then
                    If panel Is StatusBarPanel1 Or panel Is StatusBarPanel6 Or panel Is StatusBarPanel3 Then
                        BetfairBalance.updateBalance(False)
                    ElseIf panel Is SoundNotificationsStatusBarPanel AndAlso Not IsNothing(selectedTabPage) Then
                        selectedTabPage.soundNotificationsEnabled = Not selectedTabPage.soundNotificationsEnabled
                        selectedTabPage.updateActionLabel("Sound notifications " & If(selectedTabPage.soundNotificationsEnabled, "on", "off"), Color.White)
                    End If
                    Exit For
                End If
                left += panel.Width
            Next
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' The last action line, in the colour its writer put in the panel's Tag.
    ''' </summary>
    Private Sub LastAction_DrawItem(ByVal sender As Object, ByVal sbdevent As StatusBarDrawItemEventArgs) Handles LastAction.DrawItem
        Try
            Dim foreCol As Color = If(TypeOf sbdevent.Panel.Tag Is Color, CType(sbdevent.Panel.Tag, Color), My.Settings.statusBarForeColor)
            Using backBrush As New SolidBrush(My.Settings.statusBarBackColor), foreBrush As New SolidBrush(foreCol)
                sbdevent.Graphics.FillRectangle(backBrush, sbdevent.Bounds)
                sbdevent.Graphics.DrawString(sbdevent.Panel.Text, LastAction.Font, foreBrush, sbdevent.Bounds.X + 2, sbdevent.Bounds.Y + 2)
            End Using
        Catch ex As Exception
        End Try
    End Sub

#End Region

#Region "Options menu"

    Private Sub MenuItem12_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItem12.Click
        Dim f As New Preferences
        f.tb = selectedTabPage
        f.Owner = Me
        f.ShowDialog()
    End Sub

    Private Sub MenuItem61_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItem61.Click
        Dim f As New ColorPrefs
        f.Owner = Me
        f.Show()
    End Sub

    ''' <summary>
    ''' Shows or hides the betting options above the prices of the selected tab.
    ''' </summary>
    Private Sub displayBettingOptionsMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles displayBettingOptionsMenuItem.Click
        Dim tb As betfairTabPage = selectedTabPage
        If IsNothing(tb) OrElse IsNothing(tb.mainTopPanel) Then Exit Sub
        tb.mainTopPanel.Visible = Not tb.mainTopPanel.Visible
        displayBettingOptionsMenuItem.Checked = tb.mainTopPanel.Visible
    End Sub

    ''' <summary>
    ''' The Options menu ticks Display Bets Manager when the selected tab shows its bets manager.
    ''' </summary>
    Private Sub MenuItem3_DropDownOpening(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItem3.DropDownOpening
        Dim tb As betfairTabPage = selectedTabPage
        If Not IsNothing(tb) Then displayBetsManagerMenuItem.Checked = tb.betsManagerDisplayed
    End Sub

    Private Sub displayBetsManagerMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles displayBetsManagerMenuItem.Click
        Dim tb As betfairTabPage = selectedTabPage
        If IsNothing(tb) Then Exit Sub
        tb.toggleBetsManagerDisplayed()
        displayBetsManagerMenuItem.Checked = tb.betsManagerDisplayed
    End Sub

    ''' <summary>
    ''' Market Interface: Grid (MenuItem41) or Ladder (MenuItem42) for the selected tab.
    ''' </summary>
    Private Sub MenuItem41_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItem41.Click, MenuItem42.Click
        Dim tb As betfairTabPage = selectedTabPage
        If IsNothing(tb) Then Exit Sub
        Dim wanted As Integer = If(sender Is MenuItem41, 0, 1)
        If tb.betfairInterfaceType <> wanted Then tb.switchInterfaceClicked(False)
        MenuItem41.Checked = (tb.betfairInterfaceType = 0)
        MenuItem42.Checked = (tb.betfairInterfaceType = 1)
    End Sub

    Private Sub MenuItem58_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItem58.Click
        verboseDiagnostic = Not verboseDiagnostic
        MenuItem58.Checked = verboseDiagnostic
    End Sub

    Private Sub MenuItem60_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItem60.Click
        logExcelDiagnosticData = Not logExcelDiagnosticData
        MenuItem60.Checked = logExcelDiagnosticData
    End Sub

    ''' <summary>
    ''' Reset Place Bet Popup Position: the popup opens at its default place next time.
    ''' </summary>
    Private Sub MenuItem83_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItem83.Click
        My.Settings.updateBetFormX = 0
        My.Settings.updateBetFormY = 0
    End Sub

    ''' <summary>
    ''' Reset Ladder Popup Position: a stored 0 is the popup's unset position.
    ''' </summary>
    Private Sub MenuItem106_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItem106.Click
        My.Settings.ladderPopUp_X = 0
        My.Settings.ladderPopUp_Y = 0
    End Sub

    ''' <summary>
    ''' Restore Default Chart Position: an empty position puts the chart at its default place.
    ''' </summary>
    Private Sub MenuItem84_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItem84.Click
        My.Settings.chartPosition = ""
    End Sub

    ''' <summary>
    ''' Save Market Tree Diagnostic Data: every market of the tree goes to the diagnostic log.
    ''' </summary>
    Private Sub MenuItem89_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItem89.Click
        Dim nodes() As eventTreeNode = treeMarkets(Function(n) True)
        logDiagnostic(Nothing, "Market tree: " & nodes.Length & " markets", Nothing)
        For Each nde As eventTreeNode In nodes
            logDiagnostic(Nothing, "Market tree: " & nde.bfEvent.eventId & "|" & nde.path & "\" & nde.Text & "|" & If(nde.bfEvent.startTime.HasValue, Format(nde.bfEvent.startTime.Value, "yyyy-MM-dd HH:mm"), "") & "|inPlay=" & nde.bfEvent.inPlay, Nothing)
        Next
        Trace.Flush()
        MsgBox("Market tree data saved to the diagnostic log in " & logPath, MsgBoxStyle.SystemModal)
    End Sub

    Private Sub MenuItem123_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItem123.Click
        Try
            Process.Start(logPath)
        Catch ex As Exception
            MsgBox("Settings folder: " & logPath, MsgBoxStyle.SystemModal)
        End Try
    End Sub

#End Region

#Region "Market menu"

    ''' <summary>
    ''' Adds the markets a quick pick key names to the selected tab's quick pick list.
    ''' </summary>
    Private Sub addQuickPick(ByVal marketKey As String, ByVal winAndPlacePairs As Boolean, Optional ByVal withScores As Boolean = False)
        Dim tb As betfairTabPage = selectedTabPage
        If IsNothing(tb) Then Exit Sub
        tb.addMarkets(marketKey, False, winAndPlacePairs, Nothing, withScores, "", Nothing, "", False)
    End Sub

    Private Sub MenuItem19_Click(sender As Object, e As EventArgs) Handles MenuItem19.Click
        addQuickPick("UK WIN", My.Settings.loadWinAndPlaceInPairs)
    End Sub
    Private Sub MenuItem46_Click(sender As Object, e As EventArgs) Handles MenuItem46.Click
        addQuickPick("IRE WIN", My.Settings.loadWinAndPlaceInPairs)
    End Sub
    Private Sub MenuItem20_Click(sender As Object, e As EventArgs) Handles MenuItem20.Click
        addQuickPick("UK PLACE", False)
    End Sub
    Private Sub MenuItem45_Click(sender As Object, e As EventArgs) Handles MenuItem45.Click
        addQuickPick("IRE PLACE", False)
    End Sub
    Private Sub MenuItem115_Click(sender As Object, e As EventArgs) Handles MenuItem115.Click
        addQuickPick("AUS WIN", My.Settings.loadWinAndPlaceInPairs)
    End Sub
    Private Sub MenuItem116_Click(sender As Object, e As EventArgs) Handles MenuItem116.Click
        addQuickPick("AUS PLACE", False)
    End Sub
    Private Sub MenuItem10_Click(sender As Object, e As EventArgs) Handles MenuItem10.Click
        addQuickPick("AUS WIN GALLOPS", My.Settings.loadWinAndPlaceInPairs)
    End Sub
    Private Sub MenuItem117_Click(sender As Object, e As EventArgs) Handles MenuItem117.Click
        addQuickPick("AUS WIN HARNESS", My.Settings.loadWinAndPlaceInPairs)
    End Sub
    Private Sub MenuItem64_Click(sender As Object, e As EventArgs) Handles MenuItem64.Click
        addQuickPick("AUS PLACE GALLOPS", My.Settings.loadWinAndPlaceInPairs)
    End Sub
    Private Sub MenuItem65_Click(sender As Object, e As EventArgs) Handles MenuItem65.Click
        addQuickPick("AUS PLACE HARNESS", My.Settings.loadWinAndPlaceInPairs)
    End Sub
    Private Sub MenuItem21_Click(sender As Object, e As EventArgs) Handles MenuItem21.Click
        addQuickPick("US WIN", My.Settings.loadWinAndPlaceInPairs)
    End Sub
    Private Sub MenuItem22_Click(sender As Object, e As EventArgs) Handles MenuItem22.Click
        addQuickPick("US 3 TBP", False)
    End Sub
    Private Sub MenuItem82_Click(sender As Object, e As EventArgs) Handles MenuItem82.Click
        addQuickPick("US 2 TBP", False)
    End Sub
    Private Sub MenuItem119_Click(sender As Object, e As EventArgs) Handles MenuItem119.Click
        addQuickPick("NZL WIN", My.Settings.loadWinAndPlaceInPairs)
    End Sub
    Private Sub MenuItem120_Click(sender As Object, e As EventArgs) Handles MenuItem120.Click
        addQuickPick("NZL PLACE", False)
    End Sub
    Private Sub MenuItem121_Click(sender As Object, e As EventArgs) Handles MenuItem121.Click
        addQuickPick("NZL WIN GALLOPS", My.Settings.loadWinAndPlaceInPairs)
    End Sub
    Private Sub MenuItem122_Click(sender As Object, e As EventArgs) Handles MenuItem122.Click
        addQuickPick("NZL WIN HARNESS", My.Settings.loadWinAndPlaceInPairs)
    End Sub
    Private Sub MenuItem24_Click(sender As Object, e As EventArgs) Handles MenuItem24.Click
        addQuickPick("RSA WIN", My.Settings.loadWinAndPlaceInPairs)
    End Sub
    Private Sub MenuItem26_Click(sender As Object, e As EventArgs) Handles MenuItem26.Click
        addQuickPick("RSA PLACE", False)
    End Sub
    Private Sub MenuItem92_Click(sender As Object, e As EventArgs) Handles MenuItem92.Click
        addQuickPick("UAE WIN", My.Settings.loadWinAndPlaceInPairs)
    End Sub
    Private Sub MenuItem93_Click(sender As Object, e As EventArgs) Handles MenuItem93.Click
        addQuickPick("UAE PLACE", False)
    End Sub
    Private Sub MenuItem107_Click(sender As Object, e As EventArgs) Handles MenuItem107.Click
        addQuickPick("FRA WIN", My.Settings.loadWinAndPlaceInPairs)
    End Sub
    Private Sub MenuItem108_Click(sender As Object, e As EventArgs) Handles MenuItem108.Click
        addQuickPick("FRA PLACE", False)
    End Sub
    Private Sub MenuItem112_Click(sender As Object, e As EventArgs) Handles MenuItem112.Click
        addQuickPick("GER WIN", My.Settings.loadWinAndPlaceInPairs)
    End Sub
    Private Sub MenuItem113_Click(sender As Object, e As EventArgs) Handles MenuItem113.Click
        addQuickPick("GER PLACE", False)
    End Sub
    Private Sub MenuItem163_Click(sender As Object, e As EventArgs) Handles MenuItem163.Click
        addQuickPick("SWE WIN", My.Settings.loadWinAndPlaceInPairs)
    End Sub
    Private Sub MenuItem164_Click(sender As Object, e As EventArgs) Handles MenuItem164.Click
        addQuickPick("SWE PLACE", False)
    End Sub
    Private Sub MenuItem159_Click(sender As Object, e As EventArgs) Handles MenuItem159.Click
        addQuickPick("SIN WIN", My.Settings.loadWinAndPlaceInPairs)
    End Sub
    Private Sub MenuItem160_Click(sender As Object, e As EventArgs) Handles MenuItem160.Click
        addQuickPick("SIN PLACE", False)
    End Sub
    Private Sub MenuItem25_Click(sender As Object, e As EventArgs) Handles MenuItem25.Click
        addQuickPick("GREYHOUNDS WIN", False)
    End Sub
    Private Sub MenuItem56_Click(sender As Object, e As EventArgs) Handles MenuItem56.Click
        addQuickPick("GREYHOUNDS PLACE", False)
    End Sub
    Private Sub MenuItem90_Click(sender As Object, e As EventArgs) Handles MenuItem90.Click
        addQuickPick("GREYHOUNDS FC", False)
    End Sub
    Private Sub MenuItem91_Click(sender As Object, e As EventArgs) Handles MenuItem91.Click
        addQuickPick("GREYHOUNDS WIN BAGS", False)
    End Sub
    Private Sub MenuItem105_Click(sender As Object, e As EventArgs) Handles MenuItem105.Click
        addQuickPick("GREYHOUNDS WIN TELEVISED", False)
    End Sub
    Private Sub MenuItem17_Click(sender As Object, e As EventArgs) Handles MenuItem17.Click
        addQuickPick("GREYHOUNDS WIN MORNING", False)
    End Sub
    Private Sub MenuItem103_Click(sender As Object, e As EventArgs) Handles MenuItem103.Click
        addQuickPick("GREYHOUNDS WIN EVENING", False)
    End Sub
    Private Sub MenuItem18_Click(sender As Object, e As EventArgs) Handles MenuItem18.Click
        addQuickPick("GREYHOUNDS WIN AFTERNOON", False)
    End Sub
    Private Sub MenuItem77_Click(sender As Object, e As EventArgs) Handles MenuItem77.Click
        addQuickPick("AUS GREYHOUNDS WIN", False)
    End Sub
    Private Sub MenuItem137_Click(sender As Object, e As EventArgs) Handles MenuItem137.Click
        addQuickPick("AUS GREYHOUNDS PLACE", False)
    End Sub
    Private Sub MenuItem79_Click(sender As Object, e As EventArgs) Handles MenuItem79.Click
        addQuickPick("NZ GREYHOUNDS WIN", False)
    End Sub
    Private Sub MenuItem143_Click(sender As Object, e As EventArgs) Handles MenuItem143.Click
        addQuickPick("NZ GREYHOUNDS PLACE", False)
    End Sub
    Private Sub MenuItem125_Click(sender As Object, e As EventArgs) Handles MenuItem125.Click
        addQuickPick("SOCCER", False)
    End Sub
    Private Sub MenuItem126_Click(sender As Object, e As EventArgs) Handles MenuItem126.Click
        addQuickPick("SOCCER CS", False)
    End Sub
    Private Sub MenuItem129_Click(sender As Object, e As EventArgs) Handles MenuItem129.Click
        addQuickPick("SOCCER OVER/UNDER 2.5", False)
    End Sub
    Private Sub MenuItem145_Click(sender As Object, e As EventArgs) Handles MenuItem145.Click
        addQuickPick("TENNIS", False)
    End Sub
    Private Sub MenuItem146_Click(sender As Object, e As EventArgs) Handles MenuItem146.Click
        addQuickPick("TENNIS", False, True)
    End Sub
    Private Sub MenuItem111_Click(sender As Object, e As EventArgs) Handles MenuItem111.Click
        addQuickPick("MLB BASEBALL", False)
    End Sub

    ''' <summary>
    ''' Add To Quick Pick List, This market: the selected tab's market.
    ''' </summary>
    Private Sub MenuItem5_Click(sender As Object, e As EventArgs) Handles MenuItem5.Click
        Dim tb As betfairTabPage = selectedTabPage
        If IsNothing(tb) OrElse IsNothing(tb.currentMarketNode) Then Exit Sub
        tb.quickPickList.addMarket(tb.currentMarketNode)
        tb.sortQuickPickList()
    End Sub

    Private Sub MenuItem15_Click(sender As Object, e As EventArgs) Handles MenuItem15.Click
        If Not IsNothing(selectedTabPage) Then selectedTabPage.quickPickList.clearList()
    End Sub

    ''' <summary>
    ''' Auto Select Markets: wait until the scheduled off (MenuItem29) or the actual off
    ''' (MenuItem59) of the preceding race, or open each market a given number of minutes before
    ''' its off (MenuItem30).
    ''' </summary>
    Private Sub MenuItem29_Click(sender As Object, e As EventArgs) Handles MenuItem29.Click
        Dim tb As betfairTabPage = selectedTabPage
        If IsNothing(tb) Then Exit Sub
        tb.waitUntilAfterScheduledOff = Not tb.waitUntilAfterScheduledOff
        MenuItem29.Checked = tb.waitUntilAfterScheduledOff
        tb.updateQuickPickIndicators()
    End Sub

    Private Sub MenuItem59_Click(sender As Object, e As EventArgs) Handles MenuItem59.Click
        Dim tb As betfairTabPage = selectedTabPage
        If IsNothing(tb) Then Exit Sub
        tb.waitUntilAfterActualOff = Not tb.waitUntilAfterActualOff
        MenuItem59.Checked = tb.waitUntilAfterActualOff
        tb.updateQuickPickIndicators()
    End Sub

    Private Sub MenuItem30_Click(sender As Object, e As EventArgs) Handles MenuItem30.Click
        Dim tb As betfairTabPage = selectedTabPage
        If IsNothing(tb) Then Exit Sub
        If tb.autoSelectMarkets Then
            tb.autoSelectMarkets = False
        Else
            Dim mins As String = displayMyInputBox("Minutes before the off to select each market", "Auto Select Markets", tb.selectMarketOffset.ToString, -1, -1)
            If Trim(mins) = "" Then Exit Sub
            tb.selectMarketOffset = getVal(mins)
            tb.autoSelectMarkets = True
        End If
        MenuItem30.Checked = tb.autoSelectMarkets
        tb.updateQuickPickIndicators()
    End Sub

    ''' <summary>
    ''' Hide Selections Over a Given Price in the selected tab; 0 shows them all again.
    ''' </summary>
    Private Sub hideSelecMenuItem_Click(sender As Object, e As EventArgs) Handles hideSelecMenuItem.Click
        Dim tb As betfairTabPage = selectedTabPage
        If IsNothing(tb) Then Exit Sub
        Dim price As String = displayMyInputBox("Hide selections whose back price is over (0 shows all)", "Hide Selections", tb.hideSelecPrice.ToString, -1, -1)
        If Trim(price) = "" Then Exit Sub
        tb.hideSelecPrice = getVal(price)
        hideSelecMenuItem.Checked = tb.hideSelecPrice <> 0
        tb.requestRefresh()
    End Sub

    ''' <summary>
    ''' Notes: Horse (MenuItem69), Greyhound (MenuItem110) or Golf (MenuItem168) notes of the
    ''' runner named.
    ''' </summary>
    Private Sub MenuItem69_Click(sender As Object, e As EventArgs) Handles MenuItem69.Click, MenuItem110.Click, MenuItem168.Click
        Dim sport As Notes.sportEnum = Notes.sportEnum.HorseRacing
        If sender Is MenuItem110 Then sport = Notes.sportEnum.Greyhounds
        If sender Is MenuItem168 Then sport = Notes.sportEnum.Golf
        Dim name As String = displayMyInputBox("Selection name", CType(sender, ToolStripMenuItem).Text, "", -1, -1)
        If Trim(name) = "" Then Exit Sub
        Dim f As New Notes(sport)
        f.loadHorse(Trim(name))
        If f.ShowDialog(Me) = DialogResult.OK Then
            f.saveHorse()
            If Not IsNothing(selectedTabPage) Then selectedTabPage.lookupHorseNotes()
        End If
    End Sub

    Private Sub refreshBetsLogMenu_Click(sender As Object, e As EventArgs) Handles refreshBetsLogMenu.Click
        Dim tb As betfairTabPage = selectedTabPage
        If IsNothing(tb) Then Exit Sub
        Dim f As New RefreshLog
        f.Owner = Me
        f.setLogText(tb.refreshLog)
        f.Show()
    End Sub

    Private Sub MenuItem57_Click(sender As Object, e As EventArgs) Handles MenuItem57.Click
        Dim f As New LatestHorseResults
        f.Owner = Me
        f.Show()
    End Sub

    ''' <summary>
    ''' Open Market By Id: the market of the tree with that id opens in the selected tab. The id is
    ''' typed as the exchange writes it ("1.170000001"); the tree keys a market by the number after the point.
    ''' </summary>
    Private Sub MenuItem157_Click(sender As Object, e As EventArgs) Handles MenuItem157.Click
        Dim tb As betfairTabPage = selectedTabPage
        If IsNothing(tb) Then Exit Sub
        Dim id As String = displayMyInputBox("Market id", "Open Market By Id", "", -1, -1)
        If Trim(id) = "" Then Exit Sub
        Dim nde As eventTreeNode = selectMarketTreeFrm.selectMarketTree.getNodeByMarketId(CInt(getVal(Mid(id, InStr(id, ".") + 1))), True)
        If IsNothing(nde) Then
            MsgBox("Market " & id & " not found.", MsgBoxStyle.SystemModal)
        Else
            tb.goMarket(nde, True, False, False, Nothing)
        End If
    End Sub

    Private Sub HistoricalChartsToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles HistoricalChartsToolStripMenuItem.Click
        Dim f As New HistoricalCharts
        f.tb = selectedTabPage
        f.Owner = Me
        f.Show()
    End Sub

#End Region

#Region "Account, Subscription, Help and Logout"

    Private Sub MenuItem8_Click(sender As Object, e As EventArgs) Handles MenuItem8.Click
        BetfairBalance.updateBalance(False)
    End Sub

    ''' <summary>
    ''' Balance Visible (balance and exposure) and Commission Visible: a hidden panel has no width.
    ''' </summary>
    Private Sub MenuItem49_Click(sender As Object, e As EventArgs) Handles MenuItem49.Click
        MenuItem49.Checked = Not MenuItem49.Checked
        StatusBarPanel1.Width = If(MenuItem49.Checked, 170, 0)
        StatusBarPanel6.Width = If(MenuItem49.Checked, 120, 0)
        statBar.Invalidate()
    End Sub

    Private Sub MenuItem138_Click(sender As Object, e As EventArgs) Handles MenuItem138.Click
        MenuItem138.Checked = Not MenuItem138.Checked
        StatusBarPanel3.Width = If(MenuItem138.Checked, 100, 0)
        statBar.Invalidate()
    End Sub

    Private Sub MenuItem72_Click(sender As Object, e As EventArgs) Handles MenuItem72.Click
        transLogForm.Show()
        transLogForm.BringToFront()
    End Sub

    Private Sub MenuItem165_Click(sender As Object, e As EventArgs) Handles MenuItem165.Click
        If Not IsNothing(selectedTabPage) Then selectedTabPage.testBelowMinStakes()
    End Sub

    Private Sub MenuItem55_Click(sender As Object, e As EventArgs) Handles MenuItem55.Click
        autoRefreshBalance = Not autoRefreshBalance
        MenuItem55.Checked = autoRefreshBalance
    End Sub

    Private Sub MenuItem44_Click(sender As Object, e As EventArgs) Handles MenuItem44.Click
        Dim f As New Subscription
        f.ShowDialog(Me)
    End Sub

    Private Sub MenuItem16_Click(sender As Object, e As EventArgs) Handles MenuItem16.Click
        Dim f As New BetfairStatus
        f.Owner = Me
        f.Show()
    End Sub

    ''' <summary>
    ''' Ends the session and the program.
    ''' </summary>
    Private Sub LogoutMenuItem_Click(sender As Object, e As EventArgs) Handles LogoutMenuItem.Click
        If MsgBox("Log out and close the program?", MsgBoxStyle.YesNo Or MsgBoxStyle.SystemModal) <> MsgBoxResult.Yes Then Exit Sub
        logDiagnostic(Nothing, "Logged out.", Nothing)
        exchAPI.exchSessionToken = ""
        Close()
    End Sub

#End Region

#Region "Markets of the tree: quick pick and coupons"

    ''' <summary>
    ''' Start window of the coupon markets while Filter Markets by Time is on.
    ''' </summary>
    Private couponFromTime As Date
    Private couponToTime As Date

    ''' <summary>
    ''' The markets of the market tree that match, earliest start first.
    ''' </summary>
    Private Function treeMarkets(ByVal match As Func(Of eventTreeNode, Boolean)) As eventTreeNode()
        Dim found As New List(Of eventTreeNode)
        If IsNothing(selectMarketTreeFrm) OrElse IsNothing(selectMarketTreeFrm.selectMarketTree) Then Return found.ToArray
        For Each item As DictionaryEntry In selectMarketTreeFrm.selectMarketTree.allNodes
            Dim nde As eventTreeNode = TryCast(item.Value, eventTreeNode)
            If IsNothing(nde) OrElse IsNothing(nde.bfEvent) Then Continue For
            If match(nde) Then found.Add(nde)
        Next
        found.Sort(Function(a, b) Nullable.Compare(a.bfEvent.startTime, b.bfEvent.startTime))
        Return found.ToArray
    End Function

    ''' <summary>
    ''' An in-play soccer market of the given name, within the coupon time window when that
    ''' filter is on.
    ''' </summary>
    Private Function soccerCouponMarket(ByVal nde As eventTreeNode, ByVal marketName As String, ByVal inPlayOnly As Boolean) As Boolean
        If InStr("\" & nde.path & "\", "\Soccer\") = 0 Or nde.bfEvent.eventName <> marketName Then Return False
        If inPlayOnly And Not nde.bfEvent.inPlay Then Return False
        Return couponTimeOk(nde)
    End Function

    Private Function couponTimeOk(ByVal nde As eventTreeNode) As Boolean
        If Not FilterCouponMarketsByTime.Checked Then Return True
        Return nde.bfEvent.startTime.HasValue AndAlso nde.bfEvent.startTime.Value >= couponFromTime And nde.bfEvent.startTime.Value <= couponToTime
    End Function

    ''' <summary>
    ''' Opens the markets as the coupon of the selected tab, in the grid interface: the first
    ''' replaces the tab's coupon, each further one is added to it.
    ''' </summary>
    Private Sub openCouponMarkets(ByVal nodes() As eventTreeNode)
        Dim tb As betfairTabPage = selectedTabPage
        If IsNothing(tb) Then Exit Sub
        If IsNothing(nodes) OrElse nodes.Length = 0 Then
            MsgBox("No markets found.", MsgBoxStyle.SystemModal)
            Exit Sub
        End If
        If tb.betfairInterfaceType = 1 Then tb.switchInterfaceClicked(False)
        tb.goMarket(nodes(0), True, False, False, Nothing)
        For i As Integer = 1 To nodes.Length - 1
            addCouponMarket(nodes(i), Nothing)
        Next
    End Sub

    ''' <summary>
    ''' Coupon Markets, Soccer: In-Play Match Odds (MenuItem52), Match and Half Time Odds
    ''' (MenuItem53), Over/Under 1.5 to 4.5 Goals (MenuItem95 to MenuItem98), Correct Score
    ''' (MenuItem104), and All, Match Odds (MenuItem88).
    ''' </summary>
    Private Sub MenuItem52_Click(sender As Object, e As EventArgs) Handles MenuItem52.Click
        openCouponMarkets(treeMarkets(Function(n) soccerCouponMarket(n, "Match Odds", True)))
    End Sub

    Private Sub MenuItem53_Click(sender As Object, e As EventArgs) Handles MenuItem53.Click
        openCouponMarkets(treeMarkets(Function(n) soccerCouponMarket(n, "Match Odds", True) Or soccerCouponMarket(n, "Half Time", True)))
    End Sub

    Private Sub MenuItem95_Click(sender As Object, e As EventArgs) Handles MenuItem95.Click, MenuItem96.Click, MenuItem97.Click, MenuItem98.Click
        Dim marketName As String = "Over/Under " & CType(sender, ToolStripMenuItem).Text
        openCouponMarkets(treeMarkets(Function(n) soccerCouponMarket(n, marketName, True)))
    End Sub

    Private Sub MenuItem104_Click(sender As Object, e As EventArgs) Handles MenuItem104.Click
        openCouponMarkets(treeMarkets(Function(n) soccerCouponMarket(n, "Correct Score", True)))
    End Sub

    Private Sub MenuItem88_Click(sender As Object, e As EventArgs) Handles MenuItem88.Click
        openCouponMarkets(treeMarkets(Function(n) soccerCouponMarket(n, "Match Odds", False)))
    End Sub

    ''' <summary>
    ''' In-play match odds sorted by time, then country, competition and team (the market's path).
    ''' </summary>
    Private Sub MenuItem150_Click(sender As Object, e As EventArgs) Handles MenuItem150.Click
        Dim nodes() As eventTreeNode = treeMarkets(Function(n) soccerCouponMarket(n, "Match Odds", True))
        Array.Sort(nodes, Function(a, b)
                              Dim c As Integer = Nullable.Compare(a.bfEvent.startTime, b.bfEvent.startTime)
                              If c = 0 Then c = String.Compare(a.path, b.path, StringComparison.OrdinalIgnoreCase)
                              Return c
                          End Function)
        openCouponMarkets(nodes)
    End Sub

    ''' <summary>
    ''' Coupon Markets, Tennis: In Play Match Odds (MenuItem141), with scores (MenuItem142), which
    ''' turns Tennis Scores on to learn the matches that have scores.
    ''' </summary>
    Private Sub MenuItem141_Click(sender As Object, e As EventArgs) Handles MenuItem141.Click, MenuItem142.Click
        If IsNothing(selectMarketTreeFrm) Then Exit Sub
        If sender Is MenuItem142 AndAlso IsNothing(exchAPI.betfairTennisScores) Then TennisScoresMenuItem.PerformClick()
        openCouponMarkets(selectMarketTreeFrm.selectMarketTree.getAllInPlayTennis(sender Is MenuItem142, FilterCouponMarketsByTime.Checked, couponFromTime, couponToTime))
    End Sub

    ''' <summary>
    ''' Filter Markets by Time: the coupon markets are kept to those starting in the hours given.
    ''' </summary>
    Private Sub FilterCouponMarketsByTime_Click(sender As Object, e As EventArgs) Handles FilterCouponMarketsByTime.Click
        If FilterCouponMarketsByTime.Checked Then
            FilterCouponMarketsByTime.Checked = False
            Exit Sub
        End If
        Dim fromStr As String = displayMyInputBox("Markets starting from (HH:mm)", "Filter Markets by Time", Format(Now, "HH:mm"), -1, -1)
        If Trim(fromStr) = "" Then Exit Sub
        Dim toStr As String = displayMyInputBox("Markets starting by (HH:mm)", "Filter Markets by Time", "23:59", -1, -1)
        If Trim(toStr) = "" Then Exit Sub
        Dim t1, t2 As Date
        If Not Date.TryParse(Today.ToString("yyyy-MM-dd") & " " & fromStr, t1) Or Not Date.TryParse(Today.ToString("yyyy-MM-dd") & " " & toStr, t2) Then
            MsgBox("Please enter the times as HH:mm.", MsgBoxStyle.SystemModal)
            Exit Sub
        End If
        couponFromTime = t1
        couponToTime = t2
        FilterCouponMarketsByTime.Checked = True
    End Sub

    ''' <summary>
    ''' Coupon Markets, Search: the markets whose path or name holds the text, as a coupon.
    ''' </summary>
    Private Sub MenuItem127_Click(sender As Object, e As EventArgs) Handles MenuItem127.Click
        Dim key As String = displayMyInputBox("Search for", "Coupon Markets", "", -1, -1)
        If Trim(key) = "" Then Exit Sub
        openCouponMarkets(treeMarkets(Function(n) InStr((n.path & "\" & n.Text).ToUpper, Trim(key).ToUpper) <> 0 And couponTimeOk(n)))
    End Sub

    ''' <summary>
    ''' Add To Quick Pick List, Search: as the saved "SearchKey:" lists, markets from today on.
    ''' </summary>
    Private Sub MenuItem128_Click(sender As Object, e As EventArgs) Handles MenuItem128.Click
        Dim tb As betfairTabPage = selectedTabPage
        If IsNothing(tb) OrElse IsNothing(selectMarketTreeFrm) Then Exit Sub
        Dim key As String = displayMyInputBox("Search for", "Add To Quick Pick List", "", -1, -1)
        If Trim(key) = "" Then Exit Sub
        Dim startFrom As Date = Today
        Dim startBy As Date = If(My.Settings.quickPickOnlyToday, Today.AddDays(1).AddSeconds(-1), Today.AddDays(100))
        tb.addMarkets("CUSTOM", False, False, selectMarketTreeFrm.selectMarketTree.searchMarkets(Trim(key), "", False, False, startFrom, startBy), False, "", Nothing, "", False)
    End Sub

    ''' <summary>
    ''' Add To Quick Pick List, All markets currently in play.
    ''' </summary>
    Private Sub MenuItem86_Click(sender As Object, e As EventArgs) Handles MenuItem86.Click
        Dim tb As betfairTabPage = selectedTabPage
        If IsNothing(tb) Then Exit Sub
        tb.addMarkets("CUSTOM", False, False, treeMarkets(Function(n) n.bfEvent.inPlay), False, "", Nothing, "", False)
    End Sub

    ''' <summary>
    ''' Greyhounds, UK/Ireland: All IRE Win (ToolStripMenuItem1) and All IRE Place
    ''' (ToolStripMenuItem2), from today's markets when the quick pick list keeps to today.
    ''' </summary>
    Private Sub ToolStripMenuItem1_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem1.Click, ToolStripMenuItem2.Click
        Dim tb As betfairTabPage = selectedTabPage
        If IsNothing(tb) Then Exit Sub
        Dim place As Boolean = sender Is ToolStripMenuItem2
        Dim nodes() As eventTreeNode = treeMarkets(Function(n)
                                                       Dim path As String = "\" & n.path & "\"
                                                       If InStr(path, "\Greyhound Racing\") = 0 Or InStr(path, "\IRE\") = 0 Then Return False
                                                       If My.Settings.quickPickOnlyToday AndAlso (Not n.bfEvent.startTime.HasValue OrElse n.bfEvent.startTime.Value.Date <> Today) Then Return False
                                                       If place Then Return InStr(n.Text.ToUpper, "TO BE PLACED") <> 0
                                                       Return n.bfEvent.isWinMarket
                                                   End Function)
        tb.addMarkets("CUSTOM", False, False, nodes, False, "", Nothing, "", False)
    End Sub

#End Region

#Region "Excel menu"

    Private Sub MenuItem73_Click(sender As Object, e As EventArgs) Handles MenuItem73.Click
        Try
            Process.Start(IO.Path.Combine(logPath, "Excel_error_log.txt"))
        Catch ex As Exception
            MsgBox("Excel error log: " & IO.Path.Combine(logPath, "Excel_error_log.txt"), MsgBoxStyle.SystemModal)
        End Try
    End Sub

    ''' <summary>
    ''' Display Excel Link Activity: the selected tab's Excel activity log.
    ''' </summary>
    Private Sub MenuItem109_Click(sender As Object, e As EventArgs) Handles MenuItem109.Click
        Dim tb As betfairTabPage = selectedTabPage
        If IsNothing(tb) Then Exit Sub
        Dim f As New RefreshLog
        f.Text = "Excel link activity"
        f.Owner = Me
        f.setLogText(tb.excelActivityLog)
        f.Show()
    End Sub

    ''' <summary>
    ''' Log Current Prices: links the selected tab to a sheet of a workbook (the workbook's file, the
    ''' sheet and the top left cell are asked for), or ends the link that it has.
    ''' </summary>
    Private Sub excelLinkMenuItem_Click(sender As Object, e As EventArgs) Handles excelLinkMenuItem.Click
        Dim tb As betfairTabPage = selectedTabPage
        If IsNothing(tb) Then Exit Sub
        If tb.excelSheet <> "" Then
            unlinkExcel(tb)
        Else
            Dim fileName As String = Trim(displayMyInputBox("Workbook file", "Log Current Prices", IO.Path.Combine(My.Computer.FileSystem.SpecialDirectories.MyDocuments, "Book1.xlsx"), -1, -1))
            If fileName = "" Then Exit Sub
            Dim sheet As String = Trim(displayMyInputBox("Worksheet", "Log Current Prices", "Sheet1", -1, -1))
            If sheet = "" Then Exit Sub
            Dim cell As String = Trim(displayMyInputBox("Top left cell", "Log Current Prices", "A1", -1, -1))
            If cell = "" Then Exit Sub
            linkExcel(tb, fileName, sheet, cell)
        End If
        excelLinkMenuItem.Checked = (tb.excelSheet <> "")
    End Sub

    ''' <summary>
    ''' Log Multiple Sheets Quick Link: links each tab, in tab order, to the sheet of the same
    ''' position in one workbook, each from its top left cell.
    ''' </summary>
    Private Sub MenuItem78_Click(sender As Object, e As EventArgs) Handles MenuItem78.Click
        Dim fileName As String = Trim(displayMyInputBox("Workbook file", "Log Multiple Sheets Quick Link", IO.Path.Combine(My.Computer.FileSystem.SpecialDirectories.MyDocuments, "Book1.xlsx"), -1, -1))
        If fileName = "" Then Exit Sub
        Dim sheets As New List(Of String)
        Try
            SyncLock excelCOMSync
                Dim ws As Object = GetObject(fileName).Worksheets
                For i As Integer = 1 To ws.Count
                    sheets.Add(ws.Item(i).Name)
                Next
            End SyncLock
        Catch ex As Exception
            logDiagnostic(Nothing, "Excel quick link error:" & ex.ToString, Nothing)
            MsgBox("Could not open workbook " & fileName & ": " & ex.Message, MsgBoxStyle.SystemModal)
            Exit Sub
        End Try
        Dim linked As Integer = 0
        For Each page As TabPage In TabControl1.TabPages
            Dim tb As betfairTabPage = TryCast(page, betfairTabPage)
            If IsNothing(tb) Or linked >= sheets.Count Then Continue For
            linkExcel(tb, fileName, sheets(linked), "A1")
            linked += 1
        Next
        If Not IsNothing(selectedTabPage) Then excelLinkMenuItem.Checked = (selectedTabPage.excelSheet <> "")
        MsgBox(linked & " tab(s) linked to the sheets of " & fileName & ".", MsgBoxStyle.SystemModal)
    End Sub

    ''' <summary>
    ''' Log Current Bets: the linked sheets also log the market's current bets on their
    ''' "&lt;sheet&gt;_MyBets" (or "MyBets") sheet, or stop doing so.
    ''' </summary>
    Private Sub MenuItem139_Click(sender As Object, e As EventArgs) Handles MenuItem139.Click
        My.Settings.excelLogCurrentBets = Not My.Settings.excelLogCurrentBets
        MenuItem139.Checked = My.Settings.excelLogCurrentBets
        For Each page As TabPage In TabControl1.TabPages
            Dim tb As betfairTabPage = TryCast(page, betfairTabPage)
            If Not IsNothing(tb) Then tb.excelLogMyBets = My.Settings.excelLogCurrentBets
        Next
    End Sub

    ''' <summary>
    ''' Excel Connection Problem Diagnosis: what the selected tab's link reaches of the workbook,
    ''' written to the Excel diagnostic file and shown.
    ''' </summary>
    Private Sub MenuItem47_Click(sender As Object, e As EventArgs) Handles MenuItem47.Click
        Dim tb As betfairTabPage = selectedTabPage
        Dim report As String
        If IsNothing(tb) OrElse tb.excelSheet = "" OrElse IsNothing(tb.xl) Then
            report = "The selected tab is not linked to a worksheet (Excel, Log Current Prices)."
        Else
            report = tb.xl.connectionDiagnosis()
        End If
        Try
            IO.File.WriteAllText(IO.Path.Combine(logPath, "BA_Excel_Diagnostic.txt"), report)
        Catch ex As Exception
            logDiagnostic(Nothing, "Excel diagnosis file error:" & ex.ToString, Nothing)
        End Try
        MsgBox(report, MsgBoxStyle.SystemModal, "Excel Connection Problem Diagnosis")
    End Sub

    ''' <summary>
    ''' Links the tab to the sheet of the workbook file, with the cell as its top left, and writes
    ''' the market there at once.
    ''' </summary>
    Private Sub linkExcel(ByVal tb As betfairTabPage, ByVal fileName As String, ByVal sheet As String, ByVal cell As String)
        Dim conn As New betfairTabPage.excelConnectionInfo
        conn.excelFileName = fileName
        conn.excelWorkBook = IO.Path.GetFileName(fileName)
        conn.excelSheet = sheet
        conn.excelCell = cell
        tb.connectExcel(conn)
        tb.excelUpdate()
    End Sub

    ''' <summary>
    ''' Ends the tab's link: nothing more is written to or read from its sheet.
    ''' </summary>
    Private Sub unlinkExcel(ByVal tb As betfairTabPage)
        tb.excelSheet = ""
        tb.excelWorkBook = ""
        tb.xlLinkActive = False
        If Not IsNothing(tb.xl) Then tb.xl.releaseExcel()
        logDiagnostic(tb, "Excel logging stopped.", Nothing)
    End Sub

#End Region

#Region "Options, coupons, account, help and custom menu items"

    ''' <summary>
    ''' Shows lines of text in a log window under the title given.
    ''' </summary>
    Private Sub showLines(ByVal title As String, ByVal lines As ArrayList)
        Dim f As New RefreshLog
        f.Text = title
        f.Owner = Me
        f.setLogText(lines)
        f.Show()
    End Sub

    ''' <summary>
    ''' Opens the preferences at the page given.
    ''' </summary>
    Private Sub showPreferencesPage(ByVal page As Func(Of Preferences, TabPage))
        Dim f As New Preferences
        f.tb = selectedTabPage
        f.Owner = Me
        f.TabControl1.SelectedTab = page(f)
        f.ShowDialog()
    End Sub

    ''' <summary>
    ''' Chart Preferences: the page of the preferences that holds the chart options.
    ''' </summary>
    Private Sub MenuItem114_Click(sender As Object, e As EventArgs) Handles MenuItem114.Click
        showPreferencesPage(Function(f) f.TabPage9)
    End Sub

    ''' <summary>
    ''' Performance Options: the throttling page of the preferences (request limits and refresh).
    ''' </summary>
    Private Sub MenuItem62_Click(sender As Object, e As EventArgs) Handles MenuItem62.Click
        showPreferencesPage(Function(f) f.TabPage6)
    End Sub

    ''' <summary>
    ''' Custom Columns: the grid interface page of the preferences, with its display columns.
    ''' </summary>
    Private Sub MenuItem80_Click(sender As Object, e As EventArgs) Handles MenuItem80.Click
        showPreferencesPage(Function(f) f.TabPage2)
    End Sub

    ''' <summary>
    ''' Log Response Times: the response times of the price and bet requests so far go to
    ''' Response_Times.txt in the settings folder.
    ''' </summary>
    Private Sub MenuItem66_Click(sender As Object, e As EventArgs) Handles MenuItem66.Click
        Dim fName As String = IO.Path.Combine(logPath, "Response_Times.txt")
        Try
            Dim lines As New List(Of String)
            For Each data As ResponseTimesData In {exchAPI.pricesResponseTimes, exchAPI.betsResponseTimes}
                If IsNothing(data) Then Continue For
                SyncLock data.entries
                    For Each t As ResponseTimesData.ResponseTimeEntry In data.entries
                        lines.Add(String.Join(",", Format(t.reqTime, "dd/MM/yyyy HH:mm:ss.fff"), t.requestType.ToString, t.responseTime, t.timeout, t.marketId, t.selectionId, t.betId, t.info))
                    Next
                End SyncLock
            Next
            IO.File.WriteAllLines(fName, lines)
            MsgBox(lines.Count & " response times saved to " & fName, MsgBoxStyle.SystemModal)
        Catch ex As Exception
            logDiagnostic(Nothing, "Error saving response times:" & ex.ToString, Nothing)
            MsgBox("Cannot save the response times to " & fName, MsgBoxStyle.SystemModal)
        End Try
    End Sub

    ''' <summary>
    ''' Throttle Requests: the most requests a second sent for one market (0 sends them unthrottled).
    ''' </summary>
    Private Sub ThrottleRequestsMenuItem_Click(sender As Object, e As EventArgs) Handles ThrottleRequestsMenuItem.Click
        Dim limit As String = displayMyInputBox("Most requests a second for one market (0 for no limit)", "Throttle Requests", My.Settings.throttleLimit.ToString, -1, -1)
        If Trim(limit) = "" Then Exit Sub
        betfairTabPage.setThrottleLimit(CInt(getVal(limit)))
        ThrottleRequestsMenuItem.Checked = My.Settings.throttleLimit > 0
    End Sub

    ''' <summary>
    ''' Restore Standard Grid Column Layout: the grid of every market open in the grid interface
    ''' gets its standard columns again.
    ''' </summary>
    Private Sub MenuItem67_Click(sender As Object, e As EventArgs) Handles MenuItem67.Click
        For Each tp As betfairTabPage In TabControl1.TabPages
            Dim tabs As New List(Of betfairTabPage) From {tp}
            tabs.AddRange(tp.TabControl2.TabPages.OfType(Of betfairTabPage))
            For Each tb As betfairTabPage In tabs
                If tb.betfairInterfaceType = 0 AndAlso Not IsNothing(tb.gridInterface) AndAlso tb.currentMarketId <> "" Then tb.gridInterface.initGrid()
            Next
        Next
    End Sub

    ''' <summary>
    ''' Profiles: the settings profiles there are, and a new one made from the name given; a
    ''' profile is chosen at the sign-in.
    ''' </summary>
    Private Sub MenuItem71_Click(sender As Object, e As EventArgs) Handles MenuItem71.Click
        Dim profiles() As String = PortableSettingsProvider.getProfileNames()
        Dim names As String = If(IsNothing(profiles), "", String.Join(", ", profiles))
        Dim name As String = Trim(displayMyInputBox("Profile in use: " & currentProfile & vbLf & "Profiles: " & names & vbLf & "Name of a new profile", "Profiles", "", -1, -1))
        If name = "" Then Exit Sub
        If Not IsNothing(profiles) AndAlso profiles.Contains(name, StringComparer.OrdinalIgnoreCase) Then
            MsgBox("Profile " & name & " already exists.", MsgBoxStyle.SystemModal)
            Exit Sub
        End If
        PortableSettingsProvider.createProfile(name)
        MsgBox("Profile " & name & " created. Choose it when you sign in.", MsgBoxStyle.SystemModal)
    End Sub

    ''' <summary>
    ''' Market Overview Chart: the price charts of all the runners of the selected tab's market.
    ''' </summary>
    Private Sub MenuItem124_Click(sender As Object, e As EventArgs) Handles MenuItem124.Click
        If Not IsNothing(selectedTabPage) AndAlso selectedTabPage.currentMarketId <> "" Then selectedTabPage.showMarketCharts()
    End Sub

    ''' <summary>
    ''' Tennis Scores: follows the live tennis scores of the exchange's scores service, or stops.
    ''' </summary>
    Private Sub TennisScoresMenuItem_Click(sender As Object, e As EventArgs) Handles TennisScoresMenuItem.Click
        If IsNothing(exchAPI.betfairTennisScores) Then
            exchAPI.betfairTennisScores = New tennisScoresRefresher
        Else
            exchAPI.betfairTennisScores.stop()
            exchAPI.betfairTennisScores = Nothing
        End If
        TennisScoresMenuItem.Checked = Not IsNothing(exchAPI.betfairTennisScores)
    End Sub

    ''' <summary>
    ''' Export Polled API Orders To File: the replies of the exchange's current orders that the
    ''' selected tab polled (kept while the preference to record them is on) go to a file in the
    ''' settings folder.
    ''' </summary>
    Private Sub MenuItem161_Click(sender As Object, e As EventArgs) Handles MenuItem161.Click
        If IsNothing(selectedTabPage) Then Exit Sub
        selectedTabPage.refreshBetsObj.exportOrdersHistory(IO.Path.Combine(logPath, "API_Orders_" & Format(Now, "yyyyMMdd_HHmmss") & ".txt"))
    End Sub

    ''' <summary>
    ''' The account's bets on all markets from the exchange: its current ones, or its settled ones.
    ''' </summary>
    Private Function accountBets(ByVal settled As Boolean, ByRef resultCode As String) As MUBet()
        Return bfExch.getCurrentBets("0", Nothing, Nothing, False, Nothing, 30000, resultCode, False, True, False, settled)
    End Function

    ''' <summary>
    ''' The name of a market of the tree, or its id when the tree does not hold it.
    ''' </summary>
    Private Function marketName(ByVal marketId As Integer) As String
        Dim nde As eventTreeNode = Nothing
        If Not IsNothing(selectMarketTreeFrm) Then nde = selectMarketTreeFrm.selectMarketTree.getNodeByMarketId(marketId, True)
        If IsNothing(nde) Then Return "1." & marketId
        Return If(IsNothing(nde.path), "", nde.path & "\") & nde.Text
    End Function

    ''' <summary>
    ''' P&amp;L Statement: the profit and loss of the account's settled bets, market by market,
    ''' with the total.
    ''' </summary>
    Private Sub MenuItem166_Click(sender As Object, e As EventArgs) Handles MenuItem166.Click
        Dim lines As ArrayList = profitAndLossStatement()
        If IsNothing(lines) Then
            MsgBox("Cannot fetch the settled bets.", MsgBoxStyle.SystemModal)
        Else
            showLines("P&L Statement", lines)
        End If
    End Sub

    ''' <summary>
    ''' The lines of the P&amp;L statement, or Nothing when the exchange did not answer.
    ''' </summary>
    Public Function profitAndLossStatement() As ArrayList
        Dim resultCode As String = ""
        Dim bets() As MUBet = accountBets(True, resultCode)
        If resultCode <> "OK" And resultCode <> "NO_RESULTS" Then Return Nothing
        Dim lines As New ArrayList
        Dim total As Decimal = 0
        If Not IsNothing(bets) Then
            For Each g In bets.GroupBy(Function(b) b.marketId)
                Dim pl As Decimal = g.Sum(Function(b) CDec(b.profit))
                total += pl
                lines.Add(marketName(g.Key) & ": " & g.Count & " bets, profit and loss " & FormatNumber(pl, 2))
                For Each b As MUBet In g
                    lines.Add("    " & b.betId & " " & b.selectionName & " " & b.betType.ToString & " " & b.size & " @ " & b.price & " " & b.betOutcome & " " & FormatNumber(b.profit, 2))
                Next
            Next
        End If
        lines.Add("Total: " & FormatNumber(total, 2))
        Return lines
    End Function

    ''' <summary>
    ''' View All Unmatched Bets: the unmatched bets of every market of the account.
    ''' </summary>
    Private Sub MenuItem50_Click(sender As Object, e As EventArgs) Handles MenuItem50.Click
        Dim resultCode As String = ""
        Dim bets() As MUBet = accountBets(False, resultCode)
        If resultCode <> "OK" And resultCode <> "NO_RESULTS" Then
            MsgBox("Cannot fetch the current bets.", MsgBoxStyle.SystemModal)
            Exit Sub
        End If
        Dim lines As New ArrayList
        If Not IsNothing(bets) Then
            For Each b As MUBet In bets
                If b.betStatus = BetStatusEnum.U Then lines.Add(marketName(b.marketId) & ": " & b.betId & " " & b.selectionId & " " & b.betType.ToString & " " & b.size & " @ " & b.price)
            Next
        End If
        If lines.Count = 0 Then lines.Add("No unmatched bets.")
        showLines("All unmatched bets", lines)
    End Sub

    ''' <summary>
    ''' Calculate Data Requests Allowed: the price requests a second the open markets make at
    ''' their refresh rates, against the throttle limit.
    ''' </summary>
    Private Sub MenuItem68_Click(sender As Object, e As EventArgs) Handles MenuItem68.Click
        Dim markets As Integer = 0
        Dim perSecond As Decimal = 0
        For Each tp As betfairTabPage In TabControl1.TabPages
            Dim tabs As New List(Of betfairTabPage) From {tp}
            tabs.AddRange(tp.TabControl2.TabPages.OfType(Of betfairTabPage))
            For Each tb As betfairTabPage In tabs
                If tb.currentMarketId = "" Or tb.currentRefreshRate <= 0 Then Continue For
                markets += 1
                perSecond += 1 / tb.currentRefreshRate
            Next
        Next
        MsgBox(markets & " markets open, " & FormatNumber(perSecond, 2) & " price requests a second." & vbLf &
               If(My.Settings.throttleLimit > 0, "Throttle limit: " & My.Settings.throttleLimit & " requests a second for each market.", "No throttle limit."), MsgBoxStyle.SystemModal)
    End Sub

    ''' <summary>
    ''' Dashboard: the account's figures and the program's activity at a glance.
    ''' </summary>
    Private Sub MenuItem81_Click(sender As Object, e As EventArgs) Handles MenuItem81.Click
        Dim lines As New ArrayList From {
            "Balance: " & currencySymbol & FormatNumber(BetfairBalance.UKBalance, 2),
            "Exposure: " & currencySymbol & FormatNumber(BetfairBalance.UKExposure, 2),
            "Transactions this hour: " & transCounter.currentTransCount,
            "Requests in the last second: " & reqCounter.lastSecExcessCount,
            "Tabs open: " & TabControl1.TabCount}
        For Each tp As betfairTabPage In TabControl1.TabPages
            If tp.currentMarketId <> "" Then lines.Add(tp.Text & ": refresh " & tp.currentRefreshRate & " s")
        Next
        showLines("Dashboard", lines)
    End Sub

    ''' <summary>
    ''' Mirror Bets: the linked account whose bets copy this one's, with the share of each stake
    ''' placed on it; an empty name stops it.
    ''' </summary>
    Private Sub MirrorBetsMenuItem_Click(sender As Object, e As EventArgs) Handles MirrorBetsMenuItem.Click
        Dim tb As betfairTabPage = selectedTabPage
        If IsNothing(tb) Then Exit Sub
        Dim name As String = displayMyInputBox("User name of the account that mirrors the bets (empty stops it)", "Mirror Bets", tb.mirrorUserName(0), -1, -1)
        If IsNothing(name) Then Exit Sub
        tb.mirrorUserName(0) = Trim(name)
        If tb.mirrorUserName(0) <> "" Then
            Dim perc As Decimal = getVal(displayMyInputBox("Percentage of each stake", "Mirror Bets", tb.mirrorBackPerc(0).ToString, -1, -1))
            If perc > 0 Then
                tb.mirrorBackPerc(0) = perc
                tb.mirrorLayPerc(0) = perc
            End If
        End If
        MirrorBetsMenuItem.Checked = tb.mirrorUserName(0) <> ""
    End Sub

    ''' <summary>
    ''' Coupon Markets: Match, Half Time and Over/Under in play (CustomSoccerCouponMenuItem).
    ''' </summary>
    Private Sub CustomSoccerCouponMenuItem_Click(sender As Object, e As EventArgs) Handles CustomSoccerCouponMenuItem.Click
        openCouponMarkets(treeMarkets(Function(n) soccerCouponMarket(n, "Match Odds", True) Or soccerCouponMarket(n, "Half Time", True) Or
                                          (soccerCouponMarket(n, n.bfEvent.eventName, True) AndAlso n.bfEvent.eventName.StartsWith("Over/Under"))))
    End Sub

    ''' <summary>
    ''' Soccer match odds by the exchange's books: the in-play ones (MenuItem101), those in play
    ''' that the market tree does not show as in play, unmanaged (MenuItem100), or all open ones
    ''' (MenuItem102).
    ''' </summary>
    Private Sub MenuItem100_Click(sender As Object, e As EventArgs) Handles MenuItem100.Click, MenuItem101.Click, MenuItem102.Click
        Dim all() As eventTreeNode = treeMarkets(Function(n) soccerCouponMarket(n, "Match Odds", False))
        Dim managed As New HashSet(Of eventTreeNode)(all.Where(Function(n) n.bfEvent.inPlay))
        Dim nodes() As eventTreeNode = bfExch.filterInPlayMarkets(all, 0, False, sender IsNot MenuItem102)
        If Not IsNothing(nodes) And sender Is MenuItem100 Then nodes = nodes.Where(Function(n) Not managed.Contains(n)).ToArray
        openCouponMarkets(nodes)
    End Sub

    ''' <summary>
    ''' Coupon Markets: all markets currently in play.
    ''' </summary>
    Private Sub MenuItem85_Click(sender As Object, e As EventArgs) Handles MenuItem85.Click
        openCouponMarkets(treeMarkets(Function(n) n.bfEvent.inPlay And couponTimeOk(n)))
    End Sub

    ''' <summary>
    ''' Coupon Markets: My Active Markets, the markets where the account has current bets.
    ''' </summary>
    Private Sub MenuItem99_Click(sender As Object, e As EventArgs) Handles MenuItem99.Click
        Dim resultCode As String = ""
        Dim bets() As MUBet = accountBets(False, resultCode)
        If resultCode <> "OK" And resultCode <> "NO_RESULTS" Then
            MsgBox("Cannot fetch the current bets.", MsgBoxStyle.SystemModal)
            Exit Sub
        End If
        Dim ids As New HashSet(Of Integer)
        If Not IsNothing(bets) Then
            For Each b As MUBet In bets
                ids.Add(b.marketId)
            Next
        End If
        openCouponMarkets(treeMarkets(Function(n) ids.Contains(n.bfEvent.eventId)))
    End Sub

    ''' <summary>
    ''' Add To Quick Pick List, Soccer: opens its list of soccer markets.
    ''' </summary>
    Private Sub MenuItem87_Click(sender As Object, e As EventArgs) Handles MenuItem87.Click
        MenuItem87.ShowDropDown()
    End Sub

    ''' <summary>
    ''' Add To Quick Pick List, Historical Events: with a market replay subscription in force, the
    ''' recorded horse racing events of the day asked for, from the vendor's service.
    ''' </summary>
    Private Sub HistoricalDataMenuItem_Click(sender As Object, e As EventArgs) Handles HistoricalDataMenuItem.Click
        If historicalDataSubExpired Then
            MsgBox("Your Market Replay subscription has expired.", MsgBoxStyle.SystemModal)
            Exit Sub
        End If
        Dim day As String = displayMyInputBox("Date of the events (yyyy-MM-dd)", "Historical Events", Format(Today.AddDays(-1), "yyyy-MM-dd"), -1, -1)
        If Trim(day) = "" Then Exit Sub
        Try
            Dim files() As String = raldador.listHistoricalFiles("Horse Racing", Trim(day))
            Dim lines As New ArrayList
            If Not IsNothing(files) Then lines.AddRange(files)
            If lines.Count = 0 Then lines.Add("No recorded events on " & day & ".")
            showLines("Historical events " & day, lines)
        Catch ex As Exception
            logDiagnostic(Nothing, "Error listing historical events:" & ex.ToString, Nothing)
            MsgBox("Cannot fetch the historical events.", MsgBoxStyle.SystemModal)
        End Try
    End Sub

    ''' <summary>
    ''' User Forum and User Guide: pages of the vendor's web site, in the browser.
    ''' </summary>
    Private Sub MenuItem74_Click(sender As Object, e As EventArgs) Handles MenuItem74.Click, MenuItem75.Click
        Dim url As String = "https://www.vendor-software.example/" & If(sender Is MenuItem74, "forum", "userguide")
        Try
            Process.Start(url)
        Catch ex As Exception
            logDiagnostic(Nothing, "Cannot open " & url & ":" & ex.Message, Nothing)
            MsgBox("Please visit " & url, MsgBoxStyle.SystemModal)
        End Try
    End Sub

    ''' <summary>
    ''' Debugging: Display error messages shows the errors of today's diagnostic log.
    ''' </summary>
    Private Sub MenuItem28_Click(sender As Object, e As EventArgs) Handles MenuItem28.Click
        Dim lines As New ArrayList
        Try
            Trace.Flush()
            For Each fName As String In IO.Directory.GetFiles(logPath, "BA_Diagnostic*" & Format(Today, "yyyy-MM-dd") & "*.log")
                Using r As New IO.StreamReader(New IO.FileStream(fName, IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.ReadWrite))
                    Do While Not r.EndOfStream
                        Dim line As String = r.ReadLine
                        If InStr(line, "Error", CompareMethod.Text) <> 0 Or InStr(line, "Exception") <> 0 Then lines.Add(line)
                    Loop
                End Using
            Next
        Catch ex As Exception
            lines.Add("Cannot read the diagnostic log: " & ex.Message)
        End Try
        If lines.Count = 0 Then lines.Add("No errors today.")
        showLines("Error messages", lines)
    End Sub

    ''' <summary>
    ''' Debugging: Save activity log writes the selected tab's activity log to a file.
    ''' </summary>
    Private Sub MenuItem43_Click(sender As Object, e As EventArgs) Handles MenuItem43.Click
        Dim tb As betfairTabPage = selectedTabPage
        If IsNothing(tb) Then Exit Sub
        Dim fName As String = IO.Path.Combine(logPath, "Activity_log_" & Format(Now, "yyyyMMdd_HHmmss") & ".txt")
        Try
            Dim lines As New List(Of String)
            For Each line As Object In tb.activityLog
                lines.Add(line.ToString)
            Next
            IO.File.WriteAllLines(fName, lines)
            MsgBox("Activity log saved to " & fName, MsgBoxStyle.SystemModal)
        Catch ex As Exception
            logDiagnostic(Nothing, "Error saving the activity log:" & ex.ToString, Nothing)
            MsgBox("Cannot save the activity log to " & fName, MsgBoxStyle.SystemModal)
        End Try
    End Sub

    ''' <summary>
    ''' Record SP in Excel, Get Results (MenuItem36) and Get Greyhound Results (MenuItem38): the
    ''' winners of the open markets that the exchange has settled.
    ''' </summary>
    Private Sub MenuItem36_Click(sender As Object, e As EventArgs) Handles MenuItem36.Click, MenuItem38.Click
        Dim lines As New ArrayList
        For Each tp As betfairTabPage In TabControl1.TabPages
            Dim tabs As New List(Of betfairTabPage) From {tp}
            tabs.AddRange(tp.TabControl2.TabPages.OfType(Of betfairTabPage))
            For Each tb As betfairTabPage In tabs
                If tb.currentMarketId = "" Or tb.greyhoundRacing <> (sender Is MenuItem38) Or IsNothing(tb.refreshPricesObj) Then Continue For
                Dim settled As Hashtable = tb.refreshPricesObj.exchAPI.settledSelecIds
                If IsNothing(settled) Then Continue For
                For Each row As DataRow In tb.BetsData.Rows
                    Dim result As Object = settled(row("SelectionId").ToString & "_" & row("SubMarket").ToString)
                    If Not IsNothing(result) AndAlso InStr(result.ToString, "WINNER") <> 0 Then lines.Add(tb.currentMarket & ": " & row("Selection").ToString)
                Next
            Next
        Next
        If lines.Count = 0 Then lines.Add("No results yet.")
        showLines("Results", lines)
    End Sub

    ''' <summary>
    ''' Record SP in Excel, Get Results without the exchange: the latest results page.
    ''' </summary>
    Private Sub MenuItem37_Click(sender As Object, e As EventArgs) Handles MenuItem37.Click, MenuItem39.Click
        Dim f As New LatestHorseResults
        f.Owner = Me
        f.Show()
    End Sub

    ''' <summary>
    ''' The stake asked for a custom betting item; 0 when none was given.
    ''' </summary>
    Private Function askStake(ByVal title As String) As Decimal
        Return getVal(displayMyInputBox("Stake", title, My.Settings.altLayStake.ToString, -1, -1))
    End Function

    ''' <summary>
    ''' Lays the runners of the selected tab's market at their best lay prices in one request.
    ''' keep 1 keeps the bets in play; stopLoss ticks (0 for none) go with each bet.
    ''' </summary>
    Private Sub layRunners(ByVal tb As betfairTabPage, ByVal rows As List(Of DataRow), ByVal stake As Decimal, ByVal keep As Byte, ByVal stopLoss As Integer, ByVal desc As String)
        Dim n As Integer = rows.Count
        If n = 0 Then
            MsgBox("No lay prices to bet at.", MsgBoxStyle.SystemModal)
            Exit Sub
        End If
        Dim reasons(n - 1), marketIds(n - 1), subMarkets(n - 1), selecIds(n - 1), names(n - 1), types(n - 1), oddsArr(n - 1), stakes(n - 1) As String
        Dim keeps(n - 1) As Byte
        Dim stops(n - 1) As Integer
        For i As Integer = 0 To n - 1
            reasons(i) = desc
            marketIds(i) = rows(i)("MarketId").ToString
            subMarkets(i) = rows(i)("SubMarket").ToString
            selecIds(i) = rows(i)("SelectionId").ToString
            names(i) = rows(i)("Selection").ToString
            types(i) = "L"
            oddsArr(i) = tb.getOdds(rows(i)("Lay Odds 1").ToString).ToString(Globalization.CultureInfo.InvariantCulture)
            stakes(i) = stake.ToString(Globalization.CultureInfo.InvariantCulture)
            keeps(i) = keep
            stops(i) = stopLoss
        Next
        tb.multiBet(reasons, marketIds, subMarkets, selecIds, names, types, oddsArr, stakes, Nothing, keeps, Nothing, If(stopLoss <> 0, stops, Nothing), Nothing, Nothing, Nothing, Nothing,
                    "Last action: " & desc, False, Nothing, Nothing, True)
    End Sub

    ''' <summary>
    ''' The runners of the tab's market with a lay price, shortest first.
    ''' </summary>
    Private Function runnersByLayPrice(ByVal tb As betfairTabPage) As List(Of DataRow)
        Return tb.BetsData.Rows.Cast(Of DataRow).Where(Function(r) tb.getOdds(r("Lay Odds 1").ToString) > 1).OrderBy(Function(r) tb.getOdds(r("Lay Odds 1").ToString)).ToList
    End Function

    ''' <summary>
    ''' Custom, Lay favourite: the favourite of the selected tab's market at its best lay price.
    ''' </summary>
    Private Sub MenuItem54_Click(sender As Object, e As EventArgs) Handles MenuItem54.Click
        Dim tb As betfairTabPage = selectedTabPage
        If IsNothing(tb) OrElse tb.currentMarketId = "" Then Exit Sub
        Dim stake As Decimal = askStake("Lay favourite")
        If stake <= 0 Then Exit Sub
        tb.layFavouriteStake = stake
        layRunners(tb, runnersByLayPrice(tb).Take(1).ToList, stake, 0, 0, "Lay favourite")
    End Sub

    ''' <summary>
    ''' Auto Betting, Lay 3 horses - stop loss in running: the three favourites of the selected
    ''' tab's market laid and kept in play, each with the stop loss of the tab's options.
    ''' </summary>
    Private Sub MenuItem14_Click(sender As Object, e As EventArgs) Handles MenuItem14.Click
        Dim tb As betfairTabPage = selectedTabPage
        If IsNothing(tb) OrElse tb.currentMarketId = "" Then Exit Sub
        If tb.stopLossOptionsPanel.stopLoss = 0 Then
            MsgBox("Set the stop loss ticks in the betting options first.", MsgBoxStyle.SystemModal)
            Exit Sub
        End If
        Dim stake As Decimal = askStake("Lay 3 horses")
        If stake <= 0 Then Exit Sub
        layRunners(tb, runnersByLayPrice(tb).Take(3).ToList, stake, 1, tb.stopLossOptionsPanel.stopLoss, "Lay 3 horses - stop loss in running")
    End Sub

    ''' <summary>
    ''' Custom, Cancel remaining lays and back when matched: the selected tab's "Cancel after
    ''' match" option.
    ''' </summary>
    Private Sub MenuItem32_Click(sender As Object, e As EventArgs) Handles MenuItem32.Click
        Dim tb As betfairTabPage = selectedTabPage
        If IsNothing(tb) Then Exit Sub
        tb.cancelAfterMatch = Not tb.cancelAfterMatch
        MenuItem32.Checked = tb.cancelAfterMatch
    End Sub

    ''' <summary>
    ''' Bookmaking: the selected tab's whole field made ready to lay as a book, in the dutching
    ''' options.
    ''' </summary>
    Private Sub MenuItem48_Click(sender As Object, e As EventArgs) Handles MenuItem48.Click
        If Not IsNothing(selectedTabPage) AndAlso selectedTabPage.currentMarketId <> "" Then selectedTabPage.startBookmaking()
    End Sub

    ''' <summary>
    ''' Custom, Greyhound system: on the selected tab, backs or lays at the stake given the
    ''' seconds given before the off, or stops.
    ''' </summary>
    Private Sub MenuItem70_Click(sender As Object, e As EventArgs) Handles MenuItem70.Click
        Dim tb As betfairTabPage = selectedTabPage
        If IsNothing(tb) Then Exit Sub
        If tb.greyHoundSystem.active Then
            tb.greyHoundSystem.active = False
        Else
            Dim stake As Decimal = askStake("Greyhound system")
            If stake <= 0 Then Exit Sub
            tb.greyHoundSystem.stake = stake
            tb.greyHoundSystem.secondsBeforeStart = CInt(getVal(displayMyInputBox("Seconds before the off", "Greyhound system", "10", -1, -1)))
            ReDim tb.greyHoundSystem.selec(Math.Max(tb.BetsData.Rows.Count - 1, 0))
            tb.greyHoundSystem.betPlaced = False
            tb.greyHoundSystem.active = True
        End If
        MenuItem70.Checked = tb.greyHoundSystem.active
    End Sub

    ''' <summary>
    ''' Custom, Lay field when lay matched (LayFieldWhenLayMatchedMenuItem) and Lay selection when
    ''' back bet matched (LaySelectionWhenBackBetMatchedMenuItem): the stake and odds of the
    ''' follow-up lays on each runner of the selected tab; a stake of 0 stops them.
    ''' </summary>
    Private Sub LayFieldWhenLayMatchedMenuItem_Click(sender As Object, e As EventArgs) Handles LayFieldWhenLayMatchedMenuItem.Click, LaySelectionWhenBackBetMatchedMenuItem.Click
        Dim tb As betfairTabPage = selectedTabPage
        If IsNothing(tb) Then Exit Sub
        Dim item As ToolStripMenuItem = CType(sender, ToolStripMenuItem)
        Dim stake As Decimal = getVal(displayMyInputBox("Stake (0 stops it)", item.Text, "0", -1, -1))
        Dim odds As Decimal = If(stake > 0, getVal(displayMyInputBox("Odds", item.Text, "", -1, -1)), 0D)
        Dim n As Integer = Math.Max(tb.BetsData.Rows.Count - 1, 0)
        Dim stakes(n), oddsArr(n) As Decimal
        For i As Integer = 0 To n
            stakes(i) = stake
            oddsArr(i) = odds
        Next
        If sender Is LayFieldWhenLayMatchedMenuItem Then
            tb.layFieldWhenLayMatchedStake = stakes
            tb.layFieldWhenLayMatchedOdds = oddsArr
        Else
            tb.laySelecWhenBackMatchedStake = stakes
            tb.laySelecWhenBackMatchedOdds = oddsArr
        End If
        item.Checked = stake > 0
    End Sub

    ''' <summary>
    ''' Custom, Lay in running bot 1: starts or stops the bot.
    ''' </summary>
    Private Sub LayInRunningBot1MenuItem_Click(sender As Object, e As EventArgs) Handles LayInRunningBot1MenuItem.Click
        layBot1 = If(IsNothing(layBot1), New LayInRunningBot1, Nothing)
        LayInRunningBot1MenuItem.Checked = Not IsNothing(layBot1)
    End Sub

    ''' <summary>
    ''' The test timer runs the check of the minimum stakes of the selected tab once.
    ''' </summary>
    Private Sub testTimer_Tick(sender As Object, e As EventArgs) Handles testTimer.Tick
        testTimer.Stop()
        If Not IsNothing(selectedTabPage) Then selectedTabPage.testBelowMinStakes()
    End Sub

#End Region

#Region "Hidden menu items"

    ''' <summary>
    ''' Trigger Betting Enabled: the Excel triggers of the selected tab place bets or not.
    ''' </summary>
    Private Sub triggerBettingMenuItem_Click(sender As Object, e As EventArgs) Handles triggerBettingMenuItem.Click
        Dim tb As betfairTabPage = selectedTabPage
        If IsNothing(tb) Then Exit Sub
        tb.enableTriggeredBetting = Not tb.enableTriggeredBetting
        triggerBettingMenuItem.Checked = tb.enableTriggeredBetting
    End Sub

    ''' <summary>
    ''' Show Place Market beside the win market of the selected tab.
    ''' </summary>
    Private Sub showPlaceMarketMenu_Click(sender As Object, e As EventArgs) Handles showPlaceMarketMenu.Click
        Dim tb As betfairTabPage = selectedTabPage
        If IsNothing(tb) Then Exit Sub
        tb.showPlaceMarketSelected = Not tb.showPlaceMarketSelected
        showPlaceMarketMenu.Checked = tb.showPlaceMarketSelected
        tb.requestRefresh()
    End Sub

    ''' <summary>
    ''' Check Result Of Individual Bet Reference: the exchange's record of the bet.
    ''' </summary>
    Private Sub MenuItem76_Click(sender As Object, e As EventArgs) Handles MenuItem76.Click
        Dim betRef As String = displayMyInputBox("Bet reference", "Check Result Of Individual Bet Reference", "", -1, -1)
        If Trim(betRef) = "" Then Exit Sub
        Try
            Dim resp As GetBetResp = bfExch.getBet(Trim(betRef), False, True)
            If IsNothing(resp) OrElse resp.errorCode <> GetBetErrorEnum.OK OrElse IsNothing(resp.bet) Then
                MsgBox("Bet " & betRef & " not found.", MsgBoxStyle.SystemModal)
                Exit Sub
            End If
            With resp.bet
                MsgBox("Bet " & .betId & vbLf & .fullMarketName & vbLf & .selectionName & vbLf &
                       .betType.ToString & " " & .requestedSize & " at " & .price & vbLf &
                       "Status: " & .betStatus.ToString & ", matched " & .matchedSize & " at " & .avgPrice & vbLf &
                       "Profit and loss: " & .profitAndLoss, MsgBoxStyle.SystemModal)
            End With
        Catch ex As Exception
            logDiagnostic(Nothing, "Error checking bet " & betRef & ":" & ex.ToString, Nothing)
            MsgBox("Cannot fetch bet " & betRef & ".", MsgBoxStyle.SystemModal)
        End Try
    End Sub

#End Region

End Class
