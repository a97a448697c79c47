' Shows a pop-up chart window for one runner of the market held in tb, with a price ladder grid of
' traded volume and available back and lay money beside summary labels, or a full-window chart in
' ChartPanel. The constructor registers the form in tb.popUpCharts and hooks tb's
' pricesDisplayUpdated, marketLoaded and tabClosing events, and the closing handlers undo this.
' Price data arrives through autoUpdate. It re-points the stream hashtables and, at most every
' five seconds, marshals updateDisplay onto MainForm's thread. updateDisplay fills the labels and
' starts a background thread running updatePricesGrid. That thread writes into the tradedVolume
' table under pricesGridLock and sends each cell write and the final grid refresh back to
' MainForm. While a live market is suspended, data read from the exchange's runner web page
' replaces the stream data.
Imports System.Threading
Imports System.Math
Imports System.Web

Public Class SelectionChart

    Public tb As betfairTabPage
    Public selectionId As Integer
    Public currentMarketId As Integer
    Private idx_ As Integer
    ''' <summary>
    ''' Stays -1 until idx is first set, then keeps that first index; saveChartPosition uses it as
    ''' this window's slot in the saved positions list.
    ''' </summary>
    Private initialIdx As Integer = -1
    Public handicap As Double
    ''' <summary>
    ''' Backing table for WebBrowser1.PricesGrid, with one row per ladder price. Price becomes the
    ''' primary key so updatePricesGrid can Find rows by odds. WebBrowser1.offerType and rowVisible
    ''' are parallel arrays indexed by the same row positions.
    ''' </summary>
    Private tradedVolume As New DataTable
    ''' <summary>
    ''' Serializes updatePricesGrid runs, since every updateDisplay call starts a new thread for it.
    ''' </summary>
    Private ReadOnly pricesGridLock As New Object

    ''' <summary>
    ''' A System.Timers.Timer, so Elapsed runs on a thread-pool thread rather than the form's
    ''' thread.
    ''' </summary>
    Private WithEvents refreshChartTimer As New Timers.Timer
    Public autoRefresh As Boolean
    Private lastUpdatedTime As Date
    ''' <summary>
    ''' Hashtables keyed by selection id as a string, taken by reference from
    ''' tb.refreshPricesObj.exchAPI; they hold win or place tables depending on
    ''' placeMarketSelection.
    ''' </summary>
    Private tradedVolumes As Hashtable
    Private marketDepths As Hashtable
    ''' <summary>
    ''' Set True whenever traded or depth data is missing, so the next updatePricesGrid run calls
    ''' getInitialData first.
    ''' </summary>
    Private getInitialDataFailed As Boolean

    ''' <summary>
    ''' True when the chosen combo line is a place-market line, which is an odd index when win and
    ''' place lines alternate.
    ''' </summary>
    Private placeMarketSelection As Boolean
    ''' <summary>
    ''' Re-entry guard for refreshDepthAndVolumeBetfairWeb.
    ''' </summary>
    Private refreshDepthAndVolumeInProgress As Boolean

    ''' <summary>
    ''' Data scraped from the runner web page; when not Nothing it takes precedence over
    ''' tradedVolumes and marketDepths in updatePricesGrid.
    ''' </summary>
    Private tradedVolWeb() As VolumeInfo
    Private marketDepthWeb() As AvailabilityInfo
    Public Property idx As Integer
        Get
            Return idx_
        End Get
        Set(value As Integer)
            idx_ = value
            ' Only the first assignment is recorded, so switching runners later does not move the
            ' slot where this window's bounds are saved.
            If initialIdx = -1 Then initialIdx = idx_
        End Set
    End Property

    ''' <summary>
    ''' Also forwards the page to ChartPanel, guarding against a call made before
    ''' InitializeComponent has created it.
    ''' </summary>
    Public WriteOnly Property tabPage As betfairTabPage
        Set(value As betfairTabPage)
            tb = value
            If Not IsNothing(ChartPanel) Then
                ChartPanel.tabPage = value
            End If

        End Set
    End Property


    ''' <summary>
    ''' Runs after FormClosing has detached the event handlers. It disposes the refresh timer and
    ''' drops this chart from tb.popUpCharts. For live markets it then calls checkResubRequired on
    ''' the stream, mirroring the call the constructor makes after registering.
    ''' </summary>
    Private Sub SelectionChart_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        refreshChartTimer.Dispose()

        If Not IsNothing(tb) Then tb.popUpCharts.Remove(Me)
        If Not IsNothing(exchAPI.bfStream) And tb.historicMarket = False Then exchAPI.bfStream.checkResubRequired()
        tb = Nothing

    End Sub

    ''' <summary>
    ''' Detaches every handler added in New and SelectionChart_Load so tb's events no longer call
    ''' into this form. It then saves the bounds. Minimizing comes after saving so the stored bounds
    ''' are the normal window ones. Any error is ignored so closing always proceeds.
    ''' </summary>
    Private Sub SelectionChart_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        Try
            If Not IsNothing(tb) Then
                RemoveHandler tb.marketLoaded, AddressOf marketChanged
                RemoveHandler tb.tabClosing, AddressOf tabClosing
                RemoveHandler WebBrowser1.InverseAxis.CheckedChanged, AddressOf inverseAxis_CheckedChanged
                RemoveHandler tb.pricesDisplayUpdated, AddressOf autoUpdate
                RemoveHandler WebBrowser1.ChartPicture.Click, AddressOf WebBrowser1_Click
                RemoveHandler WebBrowser1.AllRB.CheckedChanged, AddressOf WebBrowser1_AllRB_CheckedChanged
                RemoveHandler WebBrowser1.Min10RB.CheckedChanged, AddressOf WebBrowser1_AllRB_CheckedChanged
                RemoveHandler WebBrowser1.H1RB.CheckedChanged, AddressOf WebBrowser1_AllRB_CheckedChanged
                RemoveHandler WebBrowser1.H3RB.CheckedChanged, AddressOf WebBrowser1_AllRB_CheckedChanged
                RemoveHandler WebBrowser1.H24RB.CheckedChanged, AddressOf WebBrowser1_AllRB_CheckedChanged
                RemoveHandler WebBrowser1.InPlayRB.CheckedChanged, AddressOf WebBrowser1_AllRB_CheckedChanged

                saveChartPosition()

                Me.WindowState = FormWindowState.Minimized

            End If


        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Stores Left, Top, Width and Height as four semicolon-separated numbers per chart slot in
    ''' My.Settings.chartPosition, using slot initialIdx. A list that is too short is padded four
    ''' entries at a time with the current bounds. Example: initialIdx = 2 gives startIdx = 8, a
    ''' stored list of 4 entries grows to 8 and then 12, and entries 8 to 11 get this window's
    ''' bounds.
    ''' </summary>
    Private Sub saveChartPosition()
        Try
            Dim positions(), sPosition As String
            Dim startIdx As Integer, i As Integer
            positions = Split(My.Settings.chartPosition, ";")
            startIdx = initialIdx * 4
            While positions.Length < startIdx + 4
                ' ReDim Preserve to Length + 3 adds four entries, because the new upper bound is
                ' one less than the new length.
                ReDim Preserve positions(positions.Length + 3)
                positions(positions.Length - 4) = Me.Left.ToString
                positions(positions.Length - 3) = Me.Top.ToString
                positions(positions.Length - 2) = Me.Width.ToString
                positions(positions.Length - 1) = Me.Height.ToString
            End While
            positions(startIdx) = Me.Left.ToString
            positions(startIdx + 1) = Me.Top.ToString
            positions(startIdx + 2) = Me.Width.ToString
            positions(startIdx + 3) = Me.Height.ToString

            ' Rejoins the entries with ';' between them and none at the end.
            sPosition = ""
            For i = 0 To positions.Length - 1
                sPosition = sPosition & positions(i)
                If i < positions.Length - 1 Then sPosition = sPosition & ";"
            Next
            My.Settings.chartPosition = sPosition

        Catch ex As Exception

        End Try


    End Sub

    ''' <summary>
    ''' Restores bounds from the slot matching the selected combo index, but only when
    ''' rememberChartPosition is on. Width and height below 100 are raised to 100. If
    ''' checkFormIsOnScreen rejects the result, the window goes to 0,0 at 780 by 500. With nothing
    ''' stored yet, the current bounds become slot 0.
    ''' </summary>
    Private Sub loadChartPosition()
        Try


            If My.Settings.rememberChartPosition = True Then
                If My.Settings.chartPosition <> "" Then
                    Dim positions() As String, startIdx As Integer
                    positions = Split(My.Settings.chartPosition, ";")
                    startIdx = SelectionCombo.SelectedIndex * 4
                    ' An index beyond the stored list falls back to slot 0 rather than failing.
                    If positions.Length < startIdx + 4 Then startIdx = 0
                    Me.Left = Val(positions(startIdx))
                    Me.Top = Val(positions(startIdx + 1))
                    If Val(positions(startIdx + 2)) < 100 Then
                        Me.Width = 100
                    Else
                        Me.Width = Val(positions(startIdx + 2))
                    End If

                    If Val(positions(startIdx + 3)) < 100 Then
                        Me.Height = 100
                    Else
                        Me.Height = Val(positions(startIdx + 3))
                    End If
                    If checkFormIsOnScreen(Me) = False Then
                        Me.Left = 0
                        Me.Top = 0
                        Me.Width = 780
                        Me.Height = 500
                    End If

                Else
                    My.Settings.chartPosition = Me.Left & ";" & Me.Top & ";" & Me.Width & ";" & Me.Height
                End If
            End If

        Catch ex As Exception

        End Try


    End Sub

    ''' <summary>
    ''' Fills SelectionCombo from tb.marketDetails.runners, appending the handicap to names in Asian
    ''' markets. When place markets are shown on the Internet interface, each runner gets two lines,
    ''' win then place. Combo index 2n is then runner n's win line and 2n+1 its place line, the same
    ''' layout SelectionCombo_SelectedIndexChanged decodes.
    ''' </summary>
    Private Sub loadSelections()
        Dim i As Integer, s As String
        Try
            If IsNothing(tb.marketDetails) Then Exit Sub

            SelectionCombo.items.Clear()
            ' SelectionCombo_SelectedIndexChanged exits on -1, so this clears the selection
            ' without loading a runner.
            SelectionCombo.SelectedIndex = -1

            For i = 0 To tb.marketDetails.runners.Length - 1
                s = tb.marketDetails.runners(i).name
                If tb.asianMarket Then s = s & " " & tb.marketDetails.runners(i).handicap.ToString
                If tb.showPlaceMarketSelected = False Or tb.betfairInterfaceType <> BetFairInterFaceTypeEnum.Internet Then
                    SelectionCombo.items.Add(New SelectionComboItem(s, "", "", 0, ""))
                Else
                    SelectionCombo.items.Add(New SelectionComboItem(s, "", "", 0, ""))
                    SelectionCombo.items.Add(New SelectionComboItem(s & " (place)", "", "", 0, ""))
                End If

            Next

            ' If the chart's idx no longer exists in the rebuilt list, for example after a market
            ' change, the window closes instead. Button2, the notes button, is shown only for
            ' horse racing, greyhound and golf markets.
            If idx <= SelectionCombo.items.Count - 1 Then
                SelectionCombo.SelectedIndex = idx
                If tb.horseRacing Or tb.greyhoundRacing Or tb.golf Then
                    Button2.Visible = True
                Else
                    Button2.Visible = False
                End If
                ChartPanel.loadRunnerMenuItems()
            Else
                Me.Close()
            End If

        Catch ex As Exception

        End Try


    End Sub

    ''' <summary>
    ''' Applies display settings, builds the price ladder rows and sets Price as the primary key. It
    ''' sizes the grid's offerType and rowVisible arrays to the row count, hooks the grid control's
    ''' events, starts the refresh timer and draws the first display. getInitialDataFailed starts
    ''' True so the first updatePricesGrid run requests data before reading it.
    ''' </summary>
    Private Sub SelectionChart_Load(sender As Object, e As EventArgs) Handles Me.Load
        Try

            setWindowTitleDarkMode(Me.Handle)

            Me.Icon = Main.appIcon

            getInitialDataFailed = True

            ChartPanel.setGraphType = My.Settings.defaultChart
            Panel1.Visible = My.Settings.chartShowSelectionDropDown
            AutoRefreshCB.Checked = My.Settings.autoRefreshBFChart

            loadSelections()

            ' Everything after this needs tb, so a window without one stops once its settings are
            ' applied.
            If IsNothing(tb) Then Exit Sub

            If tb.historicMarket Then Button1.Visible = False

            loadChartPosition()

            WebBrowser1.PricesGrid.DataSource = tradedVolume

            Dim c As DataColumn
            c = tradedVolume.Columns.Add("Price", GetType(Decimal))
            c = tradedVolume.Columns.Add("ToBack", GetType(Decimal))
            c = tradedVolume.Columns.Add("ToLay", GetType(Decimal))
            c = tradedVolume.Columns.Add("Traded", GetType(Decimal))
            c = tradedVolume.Columns.Add("BackersStake", GetType(Decimal))
            c = tradedVolume.Columns.Add("LayersLiability", GetType(Decimal))

            Dim r As DataRow, arr(5) As Object
            Dim nextRowVal As Decimal = 0

            ' Fixed-odds markets get a full ladder from 1.01 up to 1000, stepped by getNextOdds.
            ' Line markets get one row per interval between the line limits. Asian markets get no
            ' rows here, because setRowsAsianMarket builds them from the prices that arrive.
            tradedVolume.BeginLoadData()
            If tb.asianMarket = False Then
                If tb.lineMarket = False Then
                    ' The loop ends only when getNextOdds lands exactly on 1000.
                    Do Until nextRowVal = 1000
                        If nextRowVal = 0 Then
                            nextRowVal = 1.01
                        Else
                            nextRowVal = getNextOdds(nextRowVal, tb.binaryMarket, tb.asianMarket)
                        End If
                        arr(0) = nextRowVal
                        arr(1) = 0
                        arr(2) = 0
                        arr(3) = 0
                        arr(4) = 0
                        arr(5) = 0

                        r = tradedVolume.Rows.Add(arr)
                    Loop
                Else
                    Dim lineMarketVal As Decimal
                    With tb
                        For lineMarketVal = .lineMarketMinUnit To .lineMarketMaxUnit Step .lineMarketInterval
                            arr(0) = lineMarketVal
                            arr(1) = 0
                            arr(2) = 0
                            arr(3) = 0
                            arr(4) = 0
                            arr(5) = 0

                            r = tradedVolume.Rows.Add(arr)

                        Next
                    End With

                End If
            End If
            tradedVolume.EndLoadData()

            ' Price as primary key is what lets updatePricesGrid locate a row with
            ' Rows.Find(odds).
            Dim dcx(0) As DataColumn
            dcx(0) = tradedVolume.Columns("Price")
            tradedVolume.PrimaryKey = dcx

            ' For an Asian market the table is still empty, so these arrays get an upper bound of
            ' -1, meaning zero length, until setRowsAsianMarket resizes them.
            ReDim WebBrowser1.offerType(tradedVolume.Rows.Count - 1)
            ReDim WebBrowser1.rowVisible(tradedVolume.Rows.Count - 1)

            AddHandler WebBrowser1.InverseAxis.CheckedChanged, AddressOf inverseAxis_CheckedChanged

            AddHandler WebBrowser1.ChartPicture.Click, AddressOf WebBrowser1_Click

            AddHandler WebBrowser1.AllRB.CheckedChanged, AddressOf WebBrowser1_AllRB_CheckedChanged
            AddHandler WebBrowser1.Min10RB.CheckedChanged, AddressOf WebBrowser1_AllRB_CheckedChanged
            AddHandler WebBrowser1.H1RB.CheckedChanged, AddressOf WebBrowser1_AllRB_CheckedChanged
            AddHandler WebBrowser1.H3RB.CheckedChanged, AddressOf WebBrowser1_AllRB_CheckedChanged
            AddHandler WebBrowser1.H24RB.CheckedChanged, AddressOf WebBrowser1_AllRB_CheckedChanged
            AddHandler WebBrowser1.InPlayRB.CheckedChanged, AddressOf WebBrowser1_AllRB_CheckedChanged

            ' 10000 ms is the live interval; refreshChartTimer_Elapsed recalculates it for
            ' historic replays.
            refreshChartTimer.Interval = 10000
            refreshChartTimer.Start()

            updateDisplay()
            ChartPanel.updateBetfairChartBackground(True)

            ' Auto refresh applies only to chart types 0 and 4, the same rule
            ' ChartPanel_chartTypeChanged uses.
            autoRefresh = AutoRefreshCB.Checked And (ChartPanel.setGraphType = 0 Or ChartPanel.setGraphType = 4)
            ' Checking All Time runs changeTimeScale through the handler hooked above.
            WebBrowser1.AllRB.Checked = True

        Catch ex As Exception
            ' Load failures are shown as a system-modal message, while the other handlers here
            ' ignore theirs.
            MsgBox(ex.ToString, MsgBoxStyle.SystemModal)
        End Try

    End Sub

    ''' <summary>
    ''' The inverse axis checkbox only affects chart type 0, the layout with the grid.
    ''' </summary>
    Private Sub inverseAxis_CheckedChanged(sender As Object, e As EventArgs)
        If ChartPanel.setGraphType = 0 Then ChartPanel.inverseAxis = WebBrowser1.InverseAxis.Checked
    End Sub

    Private Sub WebBrowser1_AllRB_CheckedChanged(sender As Object, e As EventArgs)
        changeTimeScale()
    End Sub

    ''' <summary>
    ''' Maps whichever time-range radio button is checked to the string ChartPanel.changeTimeScale
    ''' takes. In Play is refused while tb.marketInPlay is False. All Time is then re-checked
    ''' through BeginInvoke, so the change happens after the current CheckedChanged event finishes,
    ''' and that re-check calls back into this method.
    ''' </summary>
    Private Sub changeTimeScale()
        Try

            If IsNothing(ChartPanel) Then Exit Sub
            If IsNothing(WebBrowser1) Then Exit Sub

            If WebBrowser1.AllRB.Checked = True Then ChartPanel.changeTimeScale("All Time")
            If WebBrowser1.Min10RB.Checked = True Then ChartPanel.changeTimeScale("10min")
            If WebBrowser1.H1RB.Checked = True Then ChartPanel.changeTimeScale("1h")
            If WebBrowser1.H3RB.Checked = True Then ChartPanel.changeTimeScale("3h")
            If WebBrowser1.H24RB.Checked = True Then ChartPanel.changeTimeScale("24h")
            If WebBrowser1.InPlayRB.Checked = True Then
                If tb.marketInPlay = False Then
                    BeginInvoke(
                        Sub()
                            WebBrowser1.AllRB.Checked = True
                        End Sub)
                    Exit Sub
                End If
                ChartPanel.changeTimeScale("In Play")
            End If

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Handler for tb.pricesDisplayUpdated; the argument is unused and tb is read instead. On every
    ''' event it re-points tradedVolumes and marketDepths, choosing place or win tables by
    ''' placeMarketSelection. Historic win selections take depth from
    ''' bfStream.getHistoricMarketDepths instead. Only the redraw is throttled.
    ''' </summary>
    Public Sub autoUpdate(_tb As betfairTabPage)
        If autoRefresh = False Then Exit Sub
        If IsNothing(tb) Then Exit Sub
        If IsNothing(tb.refreshPricesObj) = False Then
            If placeMarketSelection = False Then
                If IsNothing(tb.refreshPricesObj.exchAPI.tradedVolumes) = False Then tradedVolumes = tb.refreshPricesObj.exchAPI.tradedVolumes
            Else
                If IsNothing(tb.refreshPricesObj.exchAPI.tradedVolumesPlace) = False Then
                    tradedVolumes = tb.refreshPricesObj.exchAPI.tradedVolumesPlace
                End If
            End If
        End If

        If IsNothing(tb.refreshPricesObj) = False Then
            If placeMarketSelection = False Then
                If IsNothing(tb.refreshPricesObj.exchAPI.marketDepths) = False Then
                    If tb.historicMarket = False Then
                        marketDepths = tb.refreshPricesObj.exchAPI.marketDepths
                    Else
                        marketDepths = exchAPI.bfStream.getHistoricMarketDepths(currentMarketId, selectionId)
                    End If
                End If
            Else
                If IsNothing(tb.refreshPricesObj.exchAPI.marketDepthsPlace) = False Then marketDepths = tb.refreshPricesObj.exchAPI.marketDepthsPlace
            End If
        End If

        ' Historic replays measure elapsed time by the replay clock, live markets by the wall
        ' clock.
        Dim checkTime As Date
        checkTime = Now
        If tb.historicMarket Then checkTime = tb.historicTickTime

        ' Redraws only when five or more seconds separate lastUpdatedTime and checkTime. For live
        ' markets, the last depth and last traded-volume responses must also both be for
        ' tb.currentMarketId, so data from a previous market is not drawn. Abs lets a replay clock
        ' that jumped back five seconds or more trigger too. Example: last update at second 100,
        ' check at 104 skips, check at 105 redraws.
        If Abs(DateDiff(DateInterval.Second, lastUpdatedTime, checkTime)) >= 5 And (tb.refreshPricesObj.exchAPI.lastMarketDepthMarketId = tb.currentMarketId Or tb.historicMarket = True) And (tb.refreshPricesObj.exchAPI.lastTradedVolumeMarketId = tb.currentMarketId Or tb.historicMarket = True) Then
            If tb.historicMarket = False Then
                lastUpdatedTime = checkTime
            Else
                lastUpdatedTime = tb.historicTickTime
            End If

            ' MainForm.Invoke blocks the event's thread until updateDisplay has finished on
            ' MainForm's thread.
            Dim refreshChartDisp As New updateDisplayDeleg(AddressOf updateDisplay)
            MainForm.Invoke(refreshChartDisp)
        End If
    End Sub

    ''' <summary>
    ''' Each tb.marketPricesDecomp.runnerInfo entry is cut at the first '|' and split on '~'. Field
    ''' 0 is the selection id, 4 the handicap, 2 the volume, 3 the last matched price and 5 the
    ''' value shown as a percentage. Fields 8 and 9 feed the SP label, with 9 preferred when not
    ''' empty. Field 2 of every runner is summed into the total matched label.
    ''' </summary>
    Public Sub updateDisplay()
        Try
            Dim vals() As String, idx As Integer
            Dim totalVol As Decimal
            If IsNothing(tb) = False Then
                WebBrowser1.MarketLabel.Text = tb.currentMarket

                With tb.marketPricesDecomp
                    vals = .runnerInfo
                    totalVol = 0
                    ' With no runner info nothing is updated, including the grid.
                    If IsNothing(vals) Then Exit Sub
                    For idx = 0 To vals.Length - 1
                        Dim infoVals() As String
                        infoVals = vals(idx).Split("|")(0).Split("~")
                        totalVol = totalVol + getVal(infoVals(2))
                        ' Both id and handicap must match, the pair
                        ' SelectionCombo_SelectedIndexChanged stored for the chosen line.
                        If infoVals(0) = selectionId.ToString And Convert.ToDouble(getVal(infoVals(4))) = handicap Then
                            WebBrowser1.RFLabel.Text = Format(getVal(infoVals(5)), "0.0") & "%"
                            WebBrowser1.BettingVolumeLabel.Text = currencySymbol & FormatNumber(getVal(infoVals(2)), 2)
                            WebBrowser1.LastPriceMatchedLabel.Text = FormatNumber(getVal(infoVals(3)), 2)
                            If infoVals(9) = "" Then
                                WebBrowser1.BFSPLabel.Text = FormatNumber(getVal(infoVals(8)), 2)
                            Else
                                WebBrowser1.BFSPLabel.Text = FormatNumber(getVal(infoVals(9)), 2)
                            End If
                        End If

                    Next
                    WebBrowser1.TotalMatchedLabel.Text = currencySymbol & FormatNumber(totalVol, 2)
                End With

                ChartPanel.inverseAxis = WebBrowser1.InverseAxis.Checked

                ' Each call starts a new thread, and pricesGridLock in updatePricesGrid makes
                ' overlapping runs queue instead of writing the table together.
                Dim updateTSpd As New Thread(AddressOf updatePricesGrid)
                updateTSpd.IsBackground = True
                updateTSpd.Start()


            End If

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Delegate types used with MainForm.Invoke to run members on MainForm's thread.
    ''' </summary>
    Private Delegate Sub updateDisplayDeleg()

    Private Delegate Sub refreshPricesGridDeleg()
    ''' <summary>
    ''' Final UI step of updatePricesGrid. For non-Asian markets it applies row visibility through
    ''' setRowVisibility, then lets the grid paint again and repaints it.
    ''' </summary>
    Private Sub refreshPricesGrid()
        Try

            If IsNothing(tb) = False Then

                If tb.asianMarket = False Then WebBrowser1.setRowVisibility()
                WebBrowser1.suspendPainting = False
                WebBrowser1.PricesGrid.Refresh()
            End If

        Catch ex As Exception

        End Try

    End Sub

    Private Delegate Sub setTradedVolumeRowDeleg(r As DataRow, cName As String, v As Decimal)
    ''' <summary>
    ''' Runs on MainForm's thread, called through setTradedVolumeRow.
    ''' </summary>
    Private Sub setTradedVolumeRow1(r As DataRow, cName As String, v As Decimal)
        r(cName) = v

    End Sub

    ''' <summary>
    ''' Writes one cell of tradedVolume on MainForm's thread and waits for it. The table is bound to
    ''' PricesGrid, so updatePricesGrid, which runs on a worker thread, sends every cell write
    ''' through here.
    ''' </summary>
    Private Sub setTradedVolumeRow(r As DataRow, cName As String, v As Decimal)
        Dim params(2) As Object
        Dim setRowVolume As New setTradedVolumeRowDeleg(AddressOf setTradedVolumeRow1)
        params(0) = r
        params(1) = cName
        params(2) = v

        MainForm.Invoke(setRowVolume, params)


    End Sub


    ''' <summary>
    ''' Fills the ladder for the current selection on a worker thread. Scraped web data is used if
    ''' present, otherwise the entry for selectionId in tradedVolumes and marketDepths. Non-Asian
    ''' rows are first zeroed and hidden. Rows whose price matches a traded or depth entry then get
    ''' values and become visible, and prices not on the ladder are skipped. Painting stays
    ''' suspended until refreshPricesGrid or the exception handler resumes it.
    ''' </summary>
    Private Sub updatePricesGrid()
        Dim failed As Boolean = True, k As Integer, r As DataRow
        Dim tv() As VolumeInfo = Nothing, md() As AvailabilityInfo = Nothing
        SyncLock pricesGridLock
        Try
            ' getInitialData clears the flag, so one request is made per time the data is found
            ' missing.
            If getInitialDataFailed Then getInitialData()
            If IsNothing(tb) Then Exit Sub

            ' While a live market is suspended, the web page supplies the data. Otherwise earlier
            ' scraped data is dropped so the stream data is used again.
            If tb.marketSuspended = True And failed = True Then
                If tb.historicMarket = False Then refreshDepthAndVolumeBetfairWeb()
            Else
                marketDepthWeb = Nothing
                tradedVolWeb = Nothing
            End If


            If IsNothing(tradedVolWeb) = False Then
                tv = tradedVolWeb
            Else
                If IsNothing(tradedVolumes) = False Then
                    If tradedVolumes.Contains(selectionId.ToString) Then
                        tv = tradedVolumes(selectionId.ToString)
                    End If
                End If


            End If


            If IsNothing(marketDepthWeb) = False Then
                md = marketDepthWeb
            Else
                If IsNothing(marketDepths) = False Then
                    If marketDepths.Contains(selectionId.ToString) Then
                        md = marketDepths(selectionId.ToString).marketDepth
                    End If
                End If
            End If

            ' A missing source marks the data as failed so the next run requests it again, but
            ' drawing continues with whatever is present.
            If IsNothing(tv) = True Or IsNothing(md) = True Then
                getInitialDataFailed = True
            End If

            WebBrowser1.suspendPainting = True

            ' Asian markets rebuild their rows from the new prices instead of zeroing a fixed
            ' ladder. setRowsAsianMarket runs on MainForm's thread because it changes the bound
            ' table's rows.
            If tb.asianMarket = False Then

                For k = 0 To tradedVolume.Rows.Count - 1
                    setTradedVolumeRow(tradedVolume.Rows(k), "ToBack", 0)
                    setTradedVolumeRow(tradedVolume.Rows(k), "ToLay", 0)
                    setTradedVolumeRow(tradedVolume.Rows(k), "Traded", 0)
                    setTradedVolumeRow(tradedVolume.Rows(k), "BackersStake", 0)
                    setTradedVolumeRow(tradedVolume.Rows(k), "LayersLiability", 0)
                    WebBrowser1.offerType(k) = 0
                    WebBrowser1.rowVisible(k) = False
                Next
            Else
                MainForm.Invoke(Sub() setRowsAsianMarket(tv, md))

            End If
            If IsNothing(tv) = False Then

                For k = 0 To tv.Length - 1
                    Try
                        ' Find throws when the table has no primary key, and that case is treated
                        ' as no matching row.
                        r = tradedVolume.Rows.Find(tv(k).odds)
                    Catch ex As Exception
                        r = Nothing
                    End Try

                    If IsNothing(r) = False Then
                        setTradedVolumeRow(r, "Traded", tv(k).totalMatchedAmount)
                        WebBrowser1.rowVisible(tradedVolume.Rows.IndexOf(r)) = True
                    End If
                Next
            End If

            If IsNothing(md) = False Then
                For k = 0 To md.Length - 1
                    r = tradedVolume.Rows.Find(md(k).odds)
                    If IsNothing(r) = False Then

                        setTradedVolumeRow(r, "ToBack", md(k).totalAvailableBackAmount)
                        setTradedVolumeRow(r, "ToLay", md(k).totalAvailableLayAmount)
                        WebBrowser1.rowVisible(tradedVolume.Rows.IndexOf(r)) = True
                        ' offerType 1 marks back money and 2 lay money. When both are non-zero at
                        ' one price, the lay value, set second, wins.
                        If md(k).totalAvailableBackAmount <> 0 Then WebBrowser1.offerType(tradedVolume.Rows.IndexOf(r)) = 1
                        If md(k).totalAvailableLayAmount <> 0 Then WebBrowser1.offerType(tradedVolume.Rows.IndexOf(r)) = 2

                        ' Mirrors the scrape's column order, where column 4 becomes
                        ' totalBspLayAmount and column 5, headed Layers' Liability, becomes
                        ' totalBspBackAmount.
                        setTradedVolumeRow(r, "BackersStake", md(k).totalBspLayAmount)
                        setTradedVolumeRow(r, "LayersLiability", md(k).totalBspBackAmount)

                    End If
                Next
            End If

            Dim refreshPricesGridDisp As New refreshPricesGridDeleg(AddressOf refreshPricesGrid)
            MainForm.Invoke(refreshPricesGridDisp)

        Catch ex As Exception
            ' Painting is restored here because refreshPricesGrid does not run after an exception.
            WebBrowser1.suspendPainting = False
        End Try
        End SyncLock

    End Sub

    ''' <summary>
    ''' Replaces the Asian-market ladder with the sorted union of prices from traded volume and
    ''' depth. Prices are collected in a Hashtable keyed by their string form, and a duplicate key
    ''' throws on Add and is skipped. Example: traded 1.8 and 2.1 plus depth 2.1 and 2.4 give [1.8,
    ''' 2.1, 2.4]. A five-row table keeps rows 0 to 2 with these prices and loses its last two rows,
    ''' while a two-row table gains a third.
    ''' </summary>
    Private Sub setRowsAsianMarket(tradedVol() As VolumeInfo, priceItems() As AvailabilityInfo)
        Try

            Dim i As Integer
            Dim h As New Hashtable, de As DictionaryEntry
            Dim a() As Decimal, rId As Integer

            If IsNothing(tradedVol) = False Then
                For i = 0 To tradedVol.Length - 1
                    Try
                        h.Add(tradedVol(i).odds.ToString, tradedVol(i).odds)
                    Catch ex As Exception

                    End Try

                Next
            End If

            If IsNothing(priceItems) = False Then
                For i = 0 To priceItems.Length - 1
                    Try
                        h.Add(priceItems(i).odds.ToString, priceItems(i).odds)
                    Catch ex As Exception

                    End Try
                Next
            End If

            ' The key is dropped while Price values are rewritten in place, since reusing rows can
            ' briefly give two rows the same price.
            tradedVolume.PrimaryKey = Nothing

            ReDim a(h.Count - 1)
            i = 0
            For Each de In h
                a(i) = de.Value
                i = i + 1
            Next

            Array.Sort(a)
            For i = 0 To a.Length - 1
                If tradedVolume.Rows.Count < i + 1 Then
                    Dim r(5) As Object
                    r(0) = a(i)
                    r(1) = 0D
                    r(2) = 0D
                    r(3) = 0D
                    r(4) = 0D
                    r(5) = 0D
                    tradedVolume.Rows.Add(r)
                End If
                ' Rows are reused by position, so row i always ends up holding the i-th lowest
                ' price.
                tradedVolume.Rows(i).Item("Price") = a(i)
            Next

            ' Trims surplus rows from the end. If Delete leaves the count unchanged, as when it
            ' only marks a row as deleted, the loop stops instead of repeating forever.
            Do Until tradedVolume.Rows.Count <= a.Length
                Try
                    rId = tradedVolume.Rows.Count
                    tradedVolume.Rows(tradedVolume.Rows.Count - 1).Delete()
                Catch ex As Exception

                End Try
                If tradedVolume.Rows.Count = rId Then Exit Do
            Loop

            Dim dcx(0) As DataColumn
            dcx(0) = tradedVolume.Columns("Price")
            tradedVolume.PrimaryKey = dcx

            ' ReDim without Preserve both resizes the parallel arrays to the new row count and
            ' clears them.
            ReDim WebBrowser1.offerType(tradedVolume.Rows.Count - 1)
            ReDim WebBrowser1.rowVisible(tradedVolume.Rows.Count - 1)

        Catch ex As Exception
            logDiagnostic(tb, ex.ToString, Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' Redraw dispatch by chart type: types 0 and 1 rebuild labels and grid, types 2, 3 and 5
    ''' repaint ChartPanel.PictureBox1, and type 4 does nothing here.
    ''' </summary>
    Public Sub refreshChart()
        Select Case ChartPanel.setGraphType
            Case 0, 1
                updateDisplay()
            Case 2
                ChartPanel.PictureBox1.Refresh()
            Case 3
                ChartPanel.PictureBox1.Refresh()
            Case 5
                ChartPanel.PictureBox1.Refresh()
            Case 4

        End Select
    End Sub

    ''' <summary>
    ''' Sends an HTTP request with five-second connect and read timeouts and returns the response
    ''' stream, or Nothing on any failure. Closing the stream is left to the caller.
    ''' </summary>
    Private Function getFile(url As String) As IO.Stream
        Dim re As System.Net.HttpWebRequest
        Try
            re = DirectCast(Net.HttpWebRequest.Create(url), System.Net.HttpWebRequest)
            re.Timeout = 5000
            re.ReadWriteTimeout = 5000
            getFile = DirectCast(re.GetResponse, System.Net.HttpWebResponse).GetResponseStream
        Catch ex As Exception
            getFile = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Loads the runner for the chosen combo line. With win and place lines alternating, index 2n
    ''' maps to marketDetails.runners(n), and index 2n+1 maps to placeMarketDetails.runners(n) with
    ''' the place market id and placeMarketSelection set. Example: index 5 gives place runner 2. The
    ''' time scale resets to All Time and the stream tables are re-pointed as in autoUpdate.
    ''' updateDisplay then redraws without waiting for the five-second throttle.
    ''' </summary>
    Private Sub SelectionCombo_SelectedIndexChanged(sender As Object, e As EventArgs) Handles SelectionCombo.SelectedIndexChanged
        Try
            If SelectionCombo.SelectedIndex = -1 Then Exit Sub
            idx = SelectionCombo.SelectedIndex
            ChartPanel.setSelection = idx
            placeMarketSelection = False

            WebBrowser1.AllRB.Checked = True
            If tb.showPlaceMarketSelected = False Or tb.betfairInterfaceType <> BetFairInterFaceTypeEnum.Internet Then
                selectionId = tb.marketDetails.runners(idx).selectionId
                handicap = tb.marketDetails.runners(idx).handicap
                currentMarketId = Val(tb.currentMarketId)
            Else
                If idx Mod 2 = 0 Then
                    ' idx is even here, so idx / 2 is a whole number even though / yields a
                    ' Double.
                    selectionId = tb.marketDetails.runners(idx / 2).selectionId
                    handicap = tb.marketDetails.runners(idx / 2).handicap
                    currentMarketId = Val(tb.currentMarketId)
                Else
                    selectionId = tb.placeMarketDetails.runners((idx - 1) / 2).selectionId
                    handicap = tb.placeMarketDetails.runners((idx - 1) / 2).handicap
                    currentMarketId = Val(tb.placeMarketId)
                    placeMarketSelection = True
                End If
            End If


            If ChartPanel.setGraphType = 0 Then
                ' For chart type 0, rows hidden for the previous runner are shown again and the
                ' grid scrolls back to the top.
                If WebBrowser1.PricesGrid.RowCount <> 0 Then
                    For i As Integer = 0 To WebBrowser1.PricesGrid.RowCount - 1
                        WebBrowser1.PricesGrid.Rows(i).Visible = True
                    Next
                    WebBrowser1.PricesGrid.FirstDisplayedScrollingRowIndex = 0
                End If

            End If
            Me.Text = SelectionCombo.items(SelectionCombo.SelectedIndex).selecName

            If IsNothing(tb.refreshPricesObj) = False Then
            If placeMarketSelection = False Then
                If IsNothing(tb.refreshPricesObj.exchAPI.tradedVolumes) = False Then tradedVolumes = tb.refreshPricesObj.exchAPI.tradedVolumes
            Else
                If IsNothing(tb.refreshPricesObj.exchAPI.tradedVolumesPlace) = False Then
                    tradedVolumes = tb.refreshPricesObj.exchAPI.tradedVolumesPlace
                End If
            End If
            End If
            If IsNothing(tb.refreshPricesObj) = False Then
                If placeMarketSelection = False Then
                    If IsNothing(tb.refreshPricesObj.exchAPI.marketDepths) = False Then
                        If tb.historicMarket = False Then
                            marketDepths = tb.refreshPricesObj.exchAPI.marketDepths
                        Else
                            marketDepths = exchAPI.bfStream.getHistoricMarketDepths(currentMarketId, selectionId)
                        End If
                    End If
                Else
                    If IsNothing(tb.refreshPricesObj.exchAPI.marketDepthsPlace) = False Then marketDepths = tb.refreshPricesObj.exchAPI.marketDepthsPlace
                End If
            End If
            updateDisplay()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Registers with tb_.popUpCharts and hooks pricesDisplayUpdated before the designer controls
    ''' exist. marketLoaded and tabClosing are hooked afterwards through tb, which the tabPage
    ''' setter has just assigned. FormClosing removes the same handlers.
    ''' </summary>
    Public Sub New(tb_ As betfairTabPage)
        tb_.popUpCharts.Add(Me)

        If tb_.historicMarket = False Then
            ' Called after registering, matching the call in SelectionChart_FormClosed after
            ' removal.
            If IsNothing(exchAPI.bfStream) = False Then exchAPI.bfStream.checkResubRequired()
        End If
        AddHandler tb_.pricesDisplayUpdated, AddressOf autoUpdate
        InitializeComponent()

        tabPage = tb_
        ChartPanel.selecChart = Me
        WebBrowser1.tb = tb_
        AddHandler tb.marketLoaded, AddressOf marketChanged
        AddHandler tb.tabClosing, AddressOf tabClosing
    End Sub

    ''' <summary>
    ''' Handler for tb.marketLoaded. It drops scraped data from the old market, flags a fresh data
    ''' request and rebuilds the runner list. The rebuild closes the window if the chart's index no
    ''' longer exists in the new market.
    ''' </summary>
    Private Sub marketChanged()
        marketDepthWeb = Nothing
        tradedVolWeb = Nothing

        getInitialDataFailed = True
        loadSelections()
        logDiagnostic(tb, "Selection chart market changed. updating chart.", Nothing)

        If autoRefresh Then ChartPanel.updateBetfairChartBackground(True)

        ChartPanel.refreshChart(Nothing)

        Me.Text = "Market Overview - " & tb.currentMarket
    End Sub

    Private Sub tabClosing()
        Me.Close()
    End Sub

    ''' <summary>
    ''' Type 0 places ChartPanel inside WebBrowser1 beside the prices grid and keeps the
    ''' auto-refresh checkbox. Types 1 to 5 hide WebBrowser1 and dock ChartPanel to fill Panel4, and
    ''' type 5 also takes the market title and hides the selection drop-down. Auto refresh is kept
    ''' only for types 0 and 4. Those types also get a background redraw when initialChartTypeSet is
    ''' True.
    ''' </summary>
    Private Sub ChartPanel_chartTypeChanged(chartType As Integer, initialChartTypeSet As Boolean) Handles ChartPanel.chartTypeChanged
        Select Case chartType
            Case 0
                WebBrowser1.Visible = True
                ChartPanel.Visible = True
                AutoRefreshCB.Visible = True
                ChartPanel.Dock = DockStyle.None
                WebBrowser1.addChart(ChartPanel)

            Case 1
                WebBrowser1.Visible = False
                ChartPanel.Visible = True
                AutoRefreshCB.Visible = False
                ChartPanel.Dock = DockStyle.Fill
                Panel4.Controls.Add(ChartPanel)

            Case 2
                WebBrowser1.Visible = False
                ChartPanel.Visible = True
                AutoRefreshCB.Visible = False
                ChartPanel.Dock = DockStyle.Fill
                Panel4.Controls.Add(ChartPanel)

            Case 3
                WebBrowser1.Visible = False
                ChartPanel.Visible = True
                AutoRefreshCB.Visible = False
                ChartPanel.Dock = DockStyle.Fill
                Panel4.Controls.Add(ChartPanel)

            Case 4
                WebBrowser1.Visible = False
                ChartPanel.Visible = True
                AutoRefreshCB.Visible = False
                ChartPanel.Dock = DockStyle.Fill
                Panel4.Controls.Add(ChartPanel)

            Case 5
                WebBrowser1.Visible = False
                ChartPanel.Visible = True
                AutoRefreshCB.Visible = False
                Me.Text = "Market Overview - " & tb.currentMarket
                ChartPanel.Dock = DockStyle.Fill
                Panel4.Controls.Add(ChartPanel)
        End Select
        autoRefresh = AutoRefreshCB.Checked And (chartType = 0 Or chartType = 4)
        If (chartType = 0 Or chartType = 4) And initialChartTypeSet Then
            logDiagnostic(tb, "SelectionChart. Chart type changed. Updating chart", Nothing)
            ChartPanel.updateBetfairChartBackground(True)
        End If
        Panel1.Visible = My.Settings.chartShowSelectionDropDown And chartType <> 5

    End Sub

    ''' <summary>
    ''' Any resize redraws through refreshChart.
    ''' </summary>
    Private Sub ChartPanel_Resize(sender As Object, e As EventArgs) Handles ChartPanel.Resize
        refreshChart()
    End Sub

    ''' <summary>
    ''' Saves the checkbox state to settings; here auto refresh is enabled only for chart type 0.
    ''' </summary>
    Private Sub AutoRefreshCB_CheckedChanged(sender As Object, e As EventArgs) Handles AutoRefreshCB.CheckedChanged
        My.Settings.autoRefreshBFChart = AutoRefreshCB.Checked
        autoRefresh = AutoRefreshCB.Checked And ChartPanel.setGraphType = 0
    End Sub

    ''' <summary>
    ''' Opens the notes dialog for the selected line's name, with the sport taken from tb's flags.
    ''' If several flags are set, the last one checked, golf, wins. After the notes are saved,
    ''' tb.lookupHorseNotes is called.
    ''' </summary>
    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        Dim s As Notes.sportEnum
        If tb.horseRacing Then s = Notes.sportEnum.HorseRacing
        If tb.greyhoundRacing Then s = Notes.sportEnum.Greyhounds
        If tb.golf Then s = Notes.sportEnum.Golf
        Dim notesForm As Notes = New Notes(s)
        notesForm.loadHorse(SelectionCombo.items(SelectionCombo.SelectedIndex).selecName)
        If notesForm.ShowDialog = DialogResult.OK Then
            notesForm.saveHorse()
            tb.lookupHorseNotes()
        End If
    End Sub

    ''' <summary>
    ''' Opens a BetfairPopupChart owned by this window, with an address built from currentMarketId
    ''' and selectionId. The button is hidden for historic markets in SelectionChart_Load.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Try
            Dim x As New BetfairPopupChart
            x.Owner = Me
            x.Show()
            x.showChart("https://graphs.betfair.com/#/1." & currentMarketId & "/" & selectionId & "/0", tb.currentMarket)

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Clears the failure flag before calling tb.refreshPricesObj.requestRefreshWait. Even a failed
    ''' call is therefore not retried until updatePricesGrid finds data missing again.
    ''' </summary>
    Private Sub getInitialData()
        Try
            getInitialDataFailed = False
            tb.refreshPricesObj.requestRefreshWait()


        Catch ex As Exception

        End Try
    End Sub


    ''' <summary>
    ''' Runs on a thread-pool thread. For historic replays the interval is 10000 ms divided by
    ''' MainForm.HistoricTimeLine.speed, so speed 4 gives 2500 ms and speed 0.5 gives 20000 ms, and
    ''' it is only reassigned when it changes. The background redraw happens only with auto refresh
    ''' on.
    ''' </summary>
    Private Sub refreshChartTimer_Elapsed(sender As Object, e As Timers.ElapsedEventArgs) Handles refreshChartTimer.Elapsed
        If autoRefresh Then
            If tb.historicMarket = True Then
                Dim speed As Integer
                speed = Convert.ToInt32(10000 / MainForm.HistoricTimeLine.speed)
                If refreshChartTimer.Interval <> speed Then refreshChartTimer.Interval = speed
            End If
            ChartPanel.updateBetfairChartBackground(False)
        End If
    End Sub

    ''' <summary>
    ''' Reads the runner's depth and traded volume from the exchange's runner-info web page, on the
    ''' Australian or UK host per tb.ausMarket, into tradedVolWeb and marketDepthWeb. Five units are
    ''' charged to reqCounter's traded-volume throttle before the request and five to respCounter
    ''' after it, each under its lock. If the table heading is missing, the page is logged and the
    ''' previous scraped data is kept.
    ''' </summary>
    Private Sub refreshDepthAndVolumeBetfairWeb()
        If refreshDepthAndVolumeInProgress Then Exit Sub
        Try
            Dim k As Integer
            Dim str As String, res As String = ""
            Dim betfairServer As String
            Dim i, j As Integer
            Dim c As Byte
            Dim v(5) As String
            Dim p As Boolean
            Dim tvl() As VolumeInfo = Nothing
            Dim mdepth() As AvailabilityInfo = Nothing
            Dim nTradedVols As Integer = -1, nMktDepths As Integer = -1

            refreshDepthAndVolumeInProgress = True

            If tb.ausMarket Then
                betfairServer = "http://au.site.sports.betfair.com"
            Else
                betfairServer = "http://uk.site.sports.betfair.com"
            End If

            SyncLock reqCounter
                For k = 1 To 5
                    reqCounter.getRequestDelay(RequestCounter.requestType.getMarketTradedVolume, My.Settings.throttleLimit, "")
                Next
            End SyncLock

            Try
                ' A failed request leaves res as initialised, so the heading is not found and the
                ' logging branch runs.
                res = MainForm.bfWeb.getPage(betfairServer & "/betting/LoadRunnerInfoAction.do?marketId=" & currentMarketId & "&selectionId=" & selectionId, False, 30000, "sports.betfair.com")

            Catch ex As Exception

            End Try
            SyncLock respCounter
                For k = 1 To 5
                    respCounter.updateExcessCount(Now)
                Next
            End SyncLock

            ReDim v(5)

            i = InStr(res, "Layers' Liability</td>")
            If i <> 0 Then
                j = InStr(i, res, "</table>")
                If j <> 0 Then
                    res = Mid(res, i, j - i)
                    i = 1
                    ' Each <tr> gives six cells: price, back, lay, traded and two BSP amounts. For
                    ' each cell the parser moves to the next '<td ', past its '>', and past one
                    ' more tag when the content starts with '<'. It then takes the text up to the
                    ' next '<'.
                    Do While i <> 0
                        i = InStr(i, res, "<tr>")
                        If i <> 0 Then
                            For c = 0 To 5
                                i = InStr(i, res, "<td ")
                                i = InStr(i, res, ">")
                                If Mid(res, i + 1, 1) = "<" Then i = InStr(i + 1, res, ">")
                                i = i + 1
                                j = InStr(i, res, "<")
                                v(c) = Mid(res, i, j - i)
                                i = j
                            Next


                            ' A cell of '&nbsp;' counts as empty. A depth entry is made when any
                            ' back, lay or BSP cell has text, and a traded entry when the traded
                            ' cell has text. One row can therefore feed both arrays or neither.
                            ' '&nbsp;', currency symbols and thousand separators are removed
                            ' before conversion.
                            If v(1) <> "&nbsp;" Or v(2) <> "&nbsp;" Or v(4) <> "&nbsp;" Or v(5) <> "&nbsp;" Then
                                ' Counters start at -1 so the first entry lands at index 0, and
                                ' each array grows by one with ReDim Preserve. A conversion error
                                ' leaves that entry with only the fields set before it.
                                nMktDepths = nMktDepths + 1
                                ReDim Preserve mdepth(nMktDepths)
                                Try
                                    mdepth(nMktDepths) = New AvailabilityInfo
                                    mdepth(nMktDepths).odds = Convert.ToDouble(getVal(Replace(v(0), "&nbsp;", "")))
                                    mdepth(nMktDepths).totalAvailableBackAmount = Convert.ToDouble(getVal(removeThousandSeparator(Replace(Replace(v(1), "&nbsp;", ""), currencySymbol, ""))))
                                    mdepth(nMktDepths).totalAvailableLayAmount = Convert.ToDouble(getVal(removeThousandSeparator(Replace(Replace(v(2), "&nbsp;", ""), currencySymbol, ""))))
                                    mdepth(nMktDepths).totalBspBackAmount = Convert.ToDouble(getVal(removeThousandSeparator(Replace(Replace(v(5), "&nbsp;", ""), currencySymbol, ""))))
                                    mdepth(nMktDepths).totalBspLayAmount = Convert.ToDouble(getVal(removeThousandSeparator(Replace(Replace(v(4), "&nbsp;", ""), currencySymbol, ""))))

                                Catch ex As Exception
                                End Try
                            End If

                            If v(3) <> "&nbsp;" Then
                                nTradedVols = nTradedVols + 1
                                ReDim Preserve tvl(nTradedVols)
                                Try
                                    tvl(nTradedVols) = New VolumeInfo
                                    tvl(nTradedVols).odds = getVal(Replace(v(0), "&nbsp;", ""))
                                    tvl(nTradedVols).totalMatchedAmount = getVal(removeThousandSeparator(Replace(Replace(v(3), "&nbsp;", ""), currencySymbol, "")))
                                    tvl(nTradedVols).totalBspBackMatchedAmount = getVal(removeThousandSeparator(Replace(Replace(v(5), "&nbsp;", ""), currencySymbol, "")))
                                    tvl(nTradedVols).totalBspLiabilityMatchedAmount = getVal(removeThousandSeparator(Replace(Replace(v(4), "&nbsp;", ""), currencySymbol, "")))

                                Catch ex As Exception
                                End Try

                            End If
                        End If
                    Loop
                    ' Stored even when no rows qualified; both then stay Nothing, and
                    ' updatePricesGrid falls back to the stream data.
                    tradedVolWeb = tvl
                    marketDepthWeb = mdepth

                End If
            Else
                logDiagnostic(tb, "Cannot scrape Betfair chart info from website." & vbCrLf & res, Nothing)
            End If

        Catch ex As Exception
            ' On an unexpected error both scraped arrays are cleared so stream data is used.
            logDiagnostic(tb, ex.ToString, Nothing)
            tradedVolWeb = Nothing
            marketDepthWeb = Nothing
        End Try

        ' Reset after the Try block so the guard is released whether or not parsing failed.
        refreshDepthAndVolumeInProgress = False

    End Sub

    Private Sub WebBrowser1_Click(sender As Object, e As EventArgs) Handles WebBrowser1.Click
        ' Only right-clicks open ChartPanel's pop-up menu; the cast expects the click to carry
        ' MouseEventArgs.
        If CType(e, MouseEventArgs).Button = MouseButtons.Right Then ChartPanel.showChartPopUpMenu(Me, e)

    End Sub

End Class
