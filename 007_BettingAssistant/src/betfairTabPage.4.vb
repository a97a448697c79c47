' These members are the state properties and helper routines of a market tab page. Each property
' setter stores a backing field and acts only when the value really changes, though the TPD setter
' also resets its button on every call. Visible effects are pushed onto the main form's UI thread
' through MainForm.Invoke, because setters can be reached from background threads. Other effects
' go out as events such as suspendReasonUpdated and inPlayStatusChanged. The file also builds a
' price-sorted runner list for the sort-ladders hotkey, and runs a background probe that places
' small lay stakes and then partly cancels them.
Imports System.Threading
Imports System.Security.Cryptography
Imports Microsoft.Web.WebView2.Core
Imports Microsoft.Web.WebView2.WinForms
Imports System.Net.Http
Imports Newtonsoft.Json
Imports TimeZoneConverter
Partial Public Class betfairTabPage
    Inherits TabPage

    ' A wrapper function for suspending drawing for a parent control
    Public Sub SuspendDrawing(ByVal parent As Control)
        ' WM_SETREDRAW with a zero flag stops the control repainting; it stays frozen until
        ' ResumeDrawing is called on the same control.
        SendMessage(parent.Handle, WM_SETREDRAW, 0, 0)
    End Sub

    ' A wrapper function for resume drawing from a parent control
    Public Sub ResumeDrawing(ByVal parent As Control)
        ' A non-zero flag re-enables painting; Refresh is needed because changes made while
        ' suspended were never drawn.
        SendMessage(parent.Handle, WM_SETREDRAW, -1, 0)
        parent.Refresh()
    End Sub

    ''' <summary>
    ''' Setting the same text again does nothing; on a change, listeners get suspendReasonUpdated
    ''' with the current market id before this page updates its own display.
    ''' </summary>
    Public Property suspendReason As String
        Get
            suspendReason = suspendReason_
        End Get
        Set(value As String)
            If value <> suspendReason_ Then
                suspendReason_ = value
                RaiseEvent suspendReasonUpdated(currentMarketId, suspendReason_)
                updateSuspendReason(suspendReason_)
            End If
        End Set
    End Property
    ''' <summary>
    ''' The cashout button belongs to the parent page when this page is embedded in a layout,
    ''' otherwise to this page. It is only toggled when this page is the one shown: row 0 for a
    ''' standalone tab, or the parent's selected row equal to this page's layoutRow. Only interface
    ''' type 0 has the button.
    ''' </summary>
    Public Property cashoutAvailable As Boolean
        Get
            cashoutAvailable = cashoutAvailable_
        End Get
        Set(value As Boolean)
            If value <> cashoutAvailable_ Then
                cashoutAvailable_ = value
                Dim updateCashoutButton As Boolean = False
                If IsNothing(parentTabPage) Then
                    If selectedLayoutRow = 0 Then 'this is a tabbed screen
                        updateCashoutButton = True
                    End If
                Else
                    If parentTabPage.selectedLayoutRow = layoutRow Then
                        updateCashoutButton = True
                    End If
                End If
                If updateCashoutButton Then
                    If betfairInterfaceType = 0 Then
                        Dim buttonPage As betfairTabPage = If(IsNothing(parentTabPage), Me, parentTabPage)
                        ' The setter can run off the UI thread, so the control change is
                        ' marshalled there when needed.
                        If MainForm.InvokeRequired Then
                            MainForm.Invoke(Sub()
                                                buttonPage.autoCashoutButton.Visible = value
                                            End Sub)
                        Else
                            buttonPage.autoCashoutButton.Visible = value
                        End If
                    End If
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' The target page and whether it is showing are worked out before the value comparison, but
    ''' used only on a change. With currencySymbol "£" and a level of 12.5, the button reads "Auto
    ''' Cashout" and "£12.50" on two lines on pale green. A level of 0 resets it to plain "Auto
    ''' Cashout" on light gray.
    ''' </summary>
    Public Property autoCashoutLevel As Decimal
        Get
            autoCashoutLevel = autoCashoutLevel_
        End Get
        Set(value As Decimal)
            Dim parentTP As betfairTabPage
            Dim updateCashoutButton As Boolean = False
            If IsNothing(parentTabPage) Then
                parentTP = Me
                If selectedLayoutRow = 0 Then 'this is a tabbed screen
                    updateCashoutButton = True
                End If
            Else
                parentTP = parentTabPage
                If parentTP.selectedLayoutRow = layoutRow Then
                    updateCashoutButton = True
                End If
            End If
            If value <> autoCashoutLevel_ Then
                autoCashoutLevel_ = value
                If betfairInterfaceType = 0 Then
                    Dim buttonText As String = String.Format("Auto Cashout{0}{1}{2:0.00}", vbCrLf, currencySymbol, autoCashoutLevel)
                    Dim bColor As Color = Color.PaleGreen
                    If autoCashoutLevel_ = 0 Then
                        buttonText = "Auto Cashout"
                        bColor = Color.LightGray
                    End If
                    If updateCashoutButton Then
                        ' Text and colour are applied in two separate UI-thread calls.
                        If MainForm.InvokeRequired Then
                            MainForm.Invoke(Sub()
                                                parentTP.autoCashoutButton.Text = buttonText
                                            End Sub)
                            MainForm.Invoke(Sub()
                                                parentTP.autoCashoutButton.BackColor = bColor
                                            End Sub)
                        Else
                            parentTP.autoCashoutButton.Text = buttonText
                            parentTP.autoCashoutButton.BackColor = bColor
                        End If
                    End If
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Whenever a TPD key is set and TPD is supported, every assignment hides the loading image and
    ''' shows the TPD button, even if the value is unchanged. Every step is wrapped so a failed UI
    ''' update never escapes the setter.
    ''' </summary>
    Public Property tpdConnected As Boolean
        Get
            tpdConnected = tpdConnected_
        End Get
        Set(value As Boolean)
            Try
                Dim reloadLadder As Boolean
                If My.Settings.TPDKey <> "" And tpdSupported Then
                    MainForm.Invoke(Sub()
                                        Try
                                            gridInterface.tpdLoadingImage.Visible = False
                                            gridInterface.tpdButton.Visible = True
                                        Catch ex As Exception

                                        End Try
                                    End Sub)
                End If
                ' reloadLadder must be read from the old value before assignment. It is true only
                ' when leaving the connected state while a tpdMarketId is known.
                If value <> tpdConnected_ Then
                    logDiagnostic(Me, $"TPD connected property changed to {value.ToString} for market id:{currentMarketId}", Nothing)
                    If tpdConnected_ And tpdMarketId <> "" Then
                        reloadLadder = True
                    End If
                    tpdConnected_ = value
                    If My.Settings.TPDKey <> "" And tpdSupported Then
                        Try
                            MainForm.Invoke(Sub()
                                                Try
                                                    gridInterface.tpdLoadingImage.Visible = False
                                                    gridInterface.tpdButton.Visible = True
                                                Catch ex As Exception

                                                End Try
                                            End Sub)
                        Catch ex As Exception

                        End Try
                    End If
                    ' Interface type 0 rebuilds the grid and relayouts, except when reloadLadder
                    ' is set; all other cases only refresh the TPD button. The cells are repainted
                    ' afterwards in either case.
                    If betfairInterfaceType = 0 And Not (reloadLadder) Then
                        Try
                            MainForm.Invoke(Sub()
                                                Try
                                                    gridInterface.initGrid()
                                                    resizeTableLayout()
                                                Catch ex As Exception

                                                End Try

                                            End Sub)
                        Catch ex As Exception

                        End Try
                    Else
                        Try
                            MainForm.Invoke(Sub()
                                                Try
                                                    gridInterface.updateTPDButton()
                                                Catch ex As Exception

                                                End Try

                                            End Sub)
                        Catch ex As Exception

                        End Try
                    End If
                    Try
                        MainForm.Invoke(Sub()
                                            Try
                                                gridInterface.grid.refreshCells(Nothing)
                                            Catch ex As Exception

                                            End Try

                                        End Sub)
                    Catch ex As Exception

                    End Try
                End If
            Catch ex As Exception

            End Try
        End Set
    End Property

    ''' <summary>
    ''' A changed rate refreshes the balance display through a delegate run on the UI thread.
    ''' </summary>
    Public Property commissionRate As Decimal
        Get
            commissionRate = commissionRate_
        End Get
        Set(value As Decimal)
            If commissionRate_ <> value Then
                commissionRate_ = value
                Dim d As updateDisplayedCommissionDeleg = AddressOf updateDisplayedCommission
                MainForm.Invoke(d)
            End If
        End Set
    End Property

    ''' <summary>
    ''' The popup count affects what the stream subscribes to, so a change asks the stream to check
    ''' whether a resubscription is needed. It is skipped when no stream exists yet.
    ''' </summary>
    Public Property ladderPopUpInstances As Integer
        Get
            ladderPopUpInstances = ladderPopupInstances_
        End Get
        Set(value As Integer)
            If ladderPopupInstances_ <> value Then
                ladderPopupInstances_ = value
                If Not IsNothing(exchAPI.bfStream) Then
                    exchAPI.bfStream.checkResubRequired()
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Only stores the flag; unlike the other setters, no event or UI update follows.
    ''' </summary>
    Public Property marketClosed As Boolean
        Get
            marketClosed = marketClosed_
        End Get
        Set(value As Boolean)
            If value <> marketClosed_ Then
                marketClosed_ = value
            End If
        End Set
    End Property

    Private Sub updateDisplayedCommission()
        Try
            ' Window handles are compared so the balance display is refreshed only when this page
            ' is the selected tab.
            If MainForm.TabControl1.SelectedTab.Handle = Handle Then
                BetfairBalance.updateDisplay()
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' inPlayStatusChanged fires only on a transition, not on repeated assignments.
    ''' </summary>
    Public Property marketInPlay As Boolean
        Get
            marketInPlay = marketInPlay_
        End Get
        Set(value As Boolean)
            If marketInPlay_ <> value Then
                marketInPlay_ = value
                RaiseEvent inPlayStatusChanged()
            End If
        End Set
    End Property
    ''' <summary>
    ''' A change triggers a redraw of the main tab strip so the tab shows its new colour.
    ''' </summary>
    Public Property tabColor As Integer
        Get
            tabColor = tabColor_
        End Get
        Set(value As Integer)
            If tabColor_ <> value Then
                tabColor_ = value
                MainForm.TabControl1.refreshFromThread()
            End If
        End Set
    End Property

    Public Sub raiseCentreAllLaddersEvent()
        RaiseEvent centreAllLaddersHotKeyPressed()
    End Sub
    ''' <summary>
    ''' Builds one name/odds pair per runner, in marketDetails order. Each pair starts at odds 1000,
    ''' so runners with no price entry sort last. Cross-matched runner data is used only when the
    ''' crossMatching setting is on and the market is cross-matched. Any failure is swallowed and no
    ''' event is raised.
    ''' </summary>
    Public Sub raiseSortLaddersEvent()
        Try
            Dim useXRunners As Boolean = My.Settings.crossMatching And isCrossMatched
            Dim runnerInfoToUse() As String
            Dim runnerNameAndOdds(marketDetails.runners.Length - 1) As LadderPanel.runnerNameOddsStruc
            If useXRunners Then
                runnerInfoToUse = marketPricesDecomp.runnerInfoV
            Else
                runnerInfoToUse = marketPricesDecomp.runnerInfo
            End If
            For j As Integer = 0 To marketDetails.runners.Length - 1
                runnerNameAndOdds(j) = New LadderPanel.runnerNameOddsStruc
                runnerNameAndOdds(j).name = marketDetails.runners(j).name
                runnerNameAndOdds(j).odds = 1000
            Next
            Dim searchPos As Integer
            Dim runnerIndex As Integer
            For j As Integer = 0 To marketDetails.runners.Length - 1
                searchPos = -1
                For k As Integer = 0 To runnerInfoToUse.Length - 1
                    ' Each entry starts with the selection id ending at the first "~". The odds
                    ' are the text before the first "~" of the second "|" segment. For example,
                    ' "123~x|2.5~y" gives selection 123 odds of 2.5.
                    runnerIndex = InStr(runnerInfoToUse(k), "~")
                    If Val(Mid(runnerInfoToUse(k), 1, runnerIndex - 1)) = marketDetails.runners(j).selectionId Then
                        searchPos = k
                        Exit For
                    End If
                Next
                If searchPos <> -1 Then
                    Dim runnerDetails() As String
                    Dim runnerInfo() As String
                    runnerInfo = Split(runnerInfoToUse(searchPos), "|")
                    runnerDetails = Split(runnerInfo(1), "~")
                    runnerNameAndOdds(j).odds = getVal(runnerDetails(0))
                End If
            Next
            ' Bubble sort, ascending by odds, so the shortest price comes first. Swaps happen only
            ' on strictly greater odds, so runners with equal odds keep their original order.
            ' Passes repeat until one completes with no swap.
            If runnerNameAndOdds.Length >= 2 Then
                Dim runnerMoved As New LadderPanel.runnerNameOddsStruc
                Dim swapped As Boolean
                Do
                    swapped = False
                    For j As Integer = 0 To runnerNameAndOdds.Length - 2
                        If runnerNameAndOdds(j).odds > runnerNameAndOdds(j + 1).odds Then
                            swapped = True
                            runnerMoved = runnerNameAndOdds(j)
                            runnerNameAndOdds(j) = runnerNameAndOdds(j + 1)
                            runnerNameAndOdds(j + 1) = runnerMoved
                        End If
                    Next
                Loop Until Not (swapped)
            End If
            RaiseEvent sortLaddersHotKeyPressed(runnerNameAndOdds)
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' The probe runs on a background thread so the UI is not blocked and the thread does not keep
    ''' the process alive.
    ''' </summary>
    Public Sub testBelowMinStakes()
        Try
            Dim t1 As New Thread(AddressOf testBelowMinStakesThread)
            t1.IsBackground = True
            t1.Start()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Each round lays loopStake (2) on the first selection in BetsData, at the price from
    ''' calcMinStakeLayOdds for the test stake. It then cancels loopStake minus testStake, so only
    ''' testStake remains. A success is logged when the cancel returns OK with REMAINING_CANCELLED.
    ''' Test stakes rise by 0.01 from 0.01 with a one-second pause between rounds. The loop stops
    ''' once the stake reaches 1.99, so the last stake tried is 1.98.
    ''' </summary>
    Private Sub testBelowMinStakesThread()
        Try
            Dim testStake As Decimal = 0.01D
            Dim bfex As New exchAPI
            Dim placeBets(0) As PlaceExchBets
            Dim cancelBets(0) As CancelBets
            Dim placeBetsResp As PlaceBetsResp
            Dim cancelBetsResp As CancelBetsResp
            Dim loopStake As Decimal = 2
            placeBets(0) = New PlaceExchBets
            cancelBets(0) = New CancelBets
            Do
                placeBets(0).betCategoryType = BetCategoryTypeEnum.E
                placeBets(0).betPersistenceType = BetPersistenceTypeEnum.NONE
                placeBets(0).betType = BetTypeEnum.L
                placeBets(0).bspLiability = 0
                placeBets(0).handicap = 0
                placeBets(0).marketId = currentMarketId
                placeBets(0).price = calcMinStakeLayOdds(testStake, False)
                placeBets(0).size = loopStake
                placeBets(0).selectionId = BetsData.Rows(0).Item("selectionId").ToString
                placeBetsResp = bfex.placeOrders(currentMarketId, False, placeBets, 30000, Me, Nothing, False, False)
                ' The cancel targets the first bet result; any exception here or elsewhere ends
                ' the whole probe silently.
                cancelBets(0).betId = placeBetsResp.betResults(0).betId
                cancelBets(0).cancelAmount = loopStake - testStake
                cancelBetsResp = bfex.cancelOrders(currentMarketId, False, cancelBets, 30000)
                If cancelBetsResp.errorCode = CancelBetsErrorEnum.OK _
                    AndAlso cancelBetsResp.betResults(0).resultCode = CancelBetsResultEnum.REMAINING_CANCELLED Then
                    logDiagnostic(Nothing, testStake & " @ " & placeBets(0).price & " layed successfully.", Nothing)
                End If
                Thread.Sleep(1000)
                testStake = testStake + 0.01D
            Loop Until testStake = 1.99D
        Catch ex As Exception

        End Try
    End Sub

End Class
