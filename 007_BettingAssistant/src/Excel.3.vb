' Fills the header block of a worksheet cell buffer with market details, streaming flags,
' quick-pick position, balance, exposure and the transaction count. Most values are read from tb.
' The class fields totalMatched and firstRefreshAfterLinked must be set before the call. The
' balance comes from BetfairBalance for live markets and from exchAPI's historic balance for
' replayed markets.
Imports System.Threading.Thread

Imports Betting_Assistant.bfApiHandler.bfApi
Imports Betting_Assistant.odds
Imports Betting_Assistant.bfApiHandler
Imports Betting_Assistant.Orders
Imports Betting_Assistant.namedRange

Partial Public Class Excel

    ''' <summary>
    ''' Written into the header cell beside "Total matched:".
    ''' </summary>
    Public totalMatched As Decimal
    Private currentMarketId As String
    Private exchAPI As exchAPI
    ''' <summary>
    ''' When True, setColumnHeaders refreshes the balance before writing it.
    ''' </summary>
    Public firstRefreshAfterLinked As Boolean
#Region "Publish data"
    ''' <summary>
    ''' wCells is indexed (row, column) from zero. Rows 0 to 2 hold market status and row 3 holds
    ''' the captions for the price rows below it.
    ''' </summary>
    Private Sub setColumnHeaders(ByVal wCells As Object, ByRef xlRange As Object)

        Dim oSettings As String

        oSettings = ""

        wCells(0, 0) = tb.currentMarket
        wCells(0, 5) = tb.marketPath
        wCells(1, 0) = "Last updated:"

        wCells(2, 0) = "Total matched:"
        wCells(2, 3) = "Winners"
        wCells(2, 4) = tb.numberOfWinners

        wCells(2, 5) = "NR"
        wCells(2, 6) = tb.nonRunnerCount

        wCells(2, 7) = "Turn IP"

        If tb.IPMarket = True Then
            wCells(2, 8) = "Y"
        Else
            wCells(2, 8) = "N"
        End If

        wCells(0, 7) = "BFSP"

        If tb.bspMarket = True Then
            wCells(0, 8) = "Y"
        Else
            wCells(0, 8) = "N"
        End If

        wCells(0, 9) = "Streaming"

        ' F marks full price streaming, P marks other price streaming, and O is appended for order
        ' streaming. For example, prices without full streaming plus orders gives "PO", and
        ' neither setting gives an empty string.
        If My.Settings.streamPrices = True Then
            If tb.fullStreamingEnabled = True Then
                oSettings = "F"
            Else
                oSettings = "P"
            End If

        End If

        If My.Settings.streamOrders = True Then
            oSettings = oSettings + "O"
        End If

        wCells(0, 10) = oSettings

        'Quick pick list
        If tb.lastQuickPickMarket = True Then
            wCells(2, 9) = "L"
            wCells(0, 3) = ""
        Else
            If tb.firstQuickPickMarket = True Then
                wCells(2, 9) = "F"
            Else
                wCells(2, 9) = tb.quickPickList.remainingCount
            End If

            ' The next start time is only shown if another item exists. With 5 items and
            ' selecIndex 3, 4 >= 4 holds and item 4's time is shown; at selecIndex 4 nothing is
            ' written.
            If tb.quickPickList.Items.Count - 1 >= tb.quickPickList.selecIndex + 1 Then
                wCells(0, 3) = Format(CType(tb.quickPickList.Items(tb.quickPickList.selecIndex + 1), eventTreeNode).bfEvent.startTime, "HH:mm:ss")
            End If
        End If

        wCells(0, 12) = "Parent id"

        If Not IsNothing(tb.currentMarketNode) Then
            wCells(0, 13) = tb.currentMarketNode.bfEvent.parentId
        Else
            wCells(0, 13) = 0

        End If

        wCells(0, 14) = "Version"
        wCells(0, 15) = tb.marketVersion

        wCells(2, 10) = "IR Delay"
        ' Val turns the text into a number, and text that is not numeric yields 0.
        wCells(2, 11) = Val(tb.inPlayDelay)

        wCells(2, 12) = "Market id"
        wCells(2, 13) = Val(tb.currentMarketId)

        wCells(2, 14) = "Comm:"
        wCells(2, 15) = tb.commissionRate

        wCells(2, 1) = totalMatched
        wCells(2, 2) = getRaceType(tb.currentMarketNode)

        ' Live markets are stamped with the current time and replays with the tick time. Each is
        ' written both as an OLE Automation date serial and as "HH:mm:ss" text.
        If tb.historicMarket = False Then
            wCells(1, 1) = Now.ToOADate()
            wCells(1, 2) = Format(Now, "HH:mm:ss")
        Else
            wCells(1, 1) = tb.historicTickTime.ToOADate
            wCells(1, 2) = Format(tb.historicTickTime, "HH:mm:ss")
        End If

        wCells(1, 3) = tb.timeFromStart

        If tb.marketInPlay = True Then
            wCells(1, 4) = "In Play"
        Else
            wCells(1, 4) = "Not In Play"
        End If

        ' Closed takes priority over Suspended, and the cell is blanked when neither applies.
        If tb.marketClosed = True Then
            wCells(1, 5) = "Closed"
        Else
            If tb.marketSuspended = True Then
                wCells(1, 5) = "Suspended"
            Else
                wCells(1, 5) = ""
            End If
        End If

        wCells(3, 0) = "Selection name"
        wCells(3, 1) = "Back Odds 3"
        wCells(3, 3) = "Back Odds 2"
        wCells(3, 5) = "Back Odds 1"

        wCells(3, 7) = "Lay Odds 1"
        wCells(3, 9) = "Lay Odds 2"
        wCells(3, 11) = "Lay Odds 3"

        wCells(3, 13) = "Reduction factor"
        wCells(3, 14) = "Last price matched"
        wCells(3, 15) = "Total amount matched"

        If tb.enableTriggeredBetting = True Then

            wCells(1, 15) = "Refresh rate(" + FormatNumber(tb.currentRefreshRate, 1) + "):"

        End If

        If tb.showBalanceInExcel = True Then

            If firstRefreshAfterLinked = True Then
                BetfairBalance.updateBalanceThread()
            End If

            wCells(1, 7) = "Balance:"

            Dim accountFunds As GetAccountFundsResp = Nothing
            ' accountFunds stays Nothing for live markets and is only dereferenced in the historic
            ' branches.
            If tb.historicMarket = True Then
                accountFunds = exchAPI.bfOrderTestStream.getHistoricBalance
            End If

            If tb.historicMarket = False Then
                wCells(1, 8) = BetfairBalance.UKBalance
            Else

                wCells(1, 8) = accountFunds.availBalance

            End If

            wCells(1, 10) = "Exposure:"

            If tb.historicMarket = False Then
                wCells(1, 11) = BetfairBalance.UKExposure
            Else
                wCells(1, 11) = accountFunds.exposure
            End If

            ' A "U" in the cell that getCellValue reads at (2, 10) forces an immediate balance
            ' refresh, and the values written above are then overwritten.
            If Str1(getCellValue(xlRange, 2, 10, "Reading balance update trigger")) = "U" Then
                BetfairBalance.updateBalanceThread()

                wCells(1, 8) = BetfairBalance.UKBalance
                wCells(1, 11) = BetfairBalance.UKExposure

            End If

        End If

        ' Reading the count under the reqCounter lock serialises it with other code that locks the
        ' same object.
        SyncLock reqCounter
            wCells(1, 12) = "Trans:"
            wCells(1, 13) = transCounter.currentTransCount
        End SyncLock

    End Sub
#End Region


End Class
