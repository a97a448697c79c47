' Builds the header and side panel of a market page's price grid and runs its six back and six lay
' preset stake buttons. createGridControls clears the old prices controls, then lays out the
' header buttons, labels, sort list and progress bar. On historic top-level pages it also places
' the shared timeline, and it wires each preset button's Click and MouseDown. A click copies that
' button's stake into every runner row of the selected layout page, and a double click first saves
' a new value to the button and My.Settings. highlightGridPresetStakes marks the button matching a
' stake all runners share, and is skipped while gridStakesBeingPopulated is set.
Partial Class betfairTabPage
    Inherits TabPage

    Private Sub createGridControls(r As Integer)

        Try

            pricesPanel.AutoScroll = False
            ' The header is 84 pixels for live markets and 149 for historic ones, so the 61-pixel
            ' timeline placed at height minus 63 starts at 149 - 63 = 86, below the button rows.
            If Not historicMarket Then
                pricesHeaderPanel.Height = 84
            Else
                pricesHeaderPanel.Height = 149
            End If

            ' Called before the header is refilled; controls it hides, such as closeAllButton, are
            ' made visible again further down.
            removePricesControls()

            Dim i As Integer
            Dim y As Integer = 0

            ' Auto sizing lets the table grow and shrink with the grids it holds, capped only by
            ' the large MaximumSize.
            pricesPanelTableLayoutPanel.AutoSize = True
            pricesPanelTableLayoutPanel.AutoSizeMode = AutoSizeMode.GrowAndShrink
            pricesPanelTableLayoutPanel.MaximumSize = New Size(10000, 100000000)
            pricesPanelTableLayoutPanel.Dock = DockStyle.Fill

            pricesPanelTableLayoutPanel.AllowDrop = True


            pricesPanel.ContentPanel.Controls.Add(pricesPanelTableLayoutPanel)
            ' The bets manager starts collapsed to a 25-pixel strip docked right; the last step
            ' expands it through toggleBetsManagerDisplayed when the myBetsDisplayed setting asks
            ' for it.
            betsManagerDisplayed = False

            betsManagerMasterPanel.Width = 25
            betsManagerMasterPanel.Dock = DockStyle.Right
            betsManagerPanel.Dock = DockStyle.Fill
            betsManagerPanel.Width = 351
            betsManagerPanel.AutoScroll = False
            betsManagerPanel.BorderStyle = BorderStyle.Fixed3D
            betsManagerMasterPanel.Name = "BetsManager"
            betsManagerMasterPanel.Controls.Add(betsManagerPanel)
            createBetsManagerControls()

            toolStrp.Dock = DockStyle.Right
            betsManagerMasterPanel.Controls.Add(toolStrp)

            pricesPanel.ContentPanel.Controls.Add(betsManagerMasterPanel)

            ' Only the top-level page, which has no parentTabPage, adds gridInterface as row 0 of
            ' the table and sizes that row to the grid's height.
            If IsNothing(parentTabPage) Then
                pricesPanelTableLayoutPanel.addGrid(gridInterface)
                pricesPanelTableLayoutPanel.setGridHeight(0, gridInterface.h)
            End If

            gridToLadderButton = New MyButton
            gridToLadderButton.Text = "Ladder interface"
            gridToLadderButton.Width = 100
            gridToLadderButton.Height = 20
            gridToLadderButton.Top = 3
            gridToLadderButton.Left = 10
            gridToLadderButton.useParentBackground = True

            gridToLadderButton.BackColor = Color.LightGray
            pricesHeaderRightPanel.Controls.Add(gridToLadderButton)


            cancelBetsButton1 = New MyButton
            cancelBetsButton1.Width = 100
            cancelBetsButton1.Height = 28
            cancelBetsButton1.Left = 10
            cancelBetsButton1.Top = 35
            cancelBetsButton1.useParentBackground = True
            cancelBetsButton1.BackColor = Color.LightGray
            cancelBetsButton1.Text = "Cancel all bets"
            pricesHeaderRightPanel.Controls.Add(cancelBetsButton1)

            cancelBetsButton2 = New MyButton
            cancelBetsButton2.Width = 100
            cancelBetsButton2.Height = 40
            ' Placed 10 pixels right of the first cancel button, whose Right is 10 + 100 = 110, so
            ' Left is 120; it starts hidden.
            cancelBetsButton2.Left = cancelBetsButton1.Right + 10
            cancelBetsButton2.Top = 35
            cancelBetsButton2.Text = "Cancel all bets" & vbLf & "(All markets)"
            cancelBetsButton2.Visible = False
            pricesHeaderRightPanel.Controls.Add(cancelBetsButton2)

            closeAllButton.Left = 650
            closeAllButton.Top = 5
            closeAllButton.Width = 100
            closeAllButton.Height = 28
            closeAllButton.Text = "Close all positions"
            closeAllButton.BackColor = Color.PaleGreen
            closeAllButton.fixedForeColor = Color.Black
            closeAllToolTip.SetToolTip(closeAllButton, "Place bets to realise the profit displayed in the level profit column")
            pricesHeaderRightPanel.Controls.Add(closeAllButton)
            ' removePricesControls hid it when a market opened before, so it is shown again.
            closeAllButton.Visible = True


            autoCloseCountDown.AutoSize = True
            autoCloseCountDown.Text = "00:00:00"
            autoCloseCountDown.Left = 650
            autoCloseCountDown.Top = 35
            autoCloseCountDown.ForeColor = Color.Green
            autoCloseCountDown.Visible = False
            pricesHeaderRightPanel.Controls.Add(autoCloseCountDown)

            autoCloseCancelButton.Width = 15
            autoCloseCancelButton.Height = 15
            autoCloseCancelButton.Left = 636
            autoCloseCancelButton.Top = 33
            autoCloseCancelButton.SizeMode = PictureBoxSizeMode.StretchImage
            autoCloseCancelButton.Visible = False
            pricesHeaderRightPanel.Controls.Add(autoCloseCancelButton)

            altCloseAllButton.Left = 755
            altCloseAllButton.Top = 5
            altCloseAllButton.Width = 120
            altCloseAllButton.Height = 28
            altCloseAllButton.Text = "Close all positions (alt)"
            altCloseAllButton.BackColor = Color.PaleGreen
            closeAllToolTip.SetToolTip(altCloseAllButton, "Place bets to realise the profit displayed in the alt level profit column")
            ' The alt close button is shown only when the alt level profit setting is on.
            altCloseAllButton.Visible = My.Settings.altLevelProfitEnabled
            pricesHeaderRightPanel.Controls.Add(altCloseAllButton)

            ' Right is Left plus Width even for a hidden control, so this is 755 + 120 + 20 = 895
            ' whether or not the alt close button shows.
            autoCashoutButton.Left = altCloseAllButton.Right + 20
            autoCashoutButton.Top = 5
            autoCashoutButton.Width = 120
            autoCashoutButton.Height = 50
            autoCashoutButton.BackColor = Color.LightGray

            autoCashoutButton.fixedForeColor = Color.Black
            autoCashoutButton.Visible = cashoutAvailable
            ' A zero autoCashoutLevel means no level is set and the button reads plain Auto
            ' Cashout; otherwise the level goes on a second line with the currency symbol and two
            ' decimals, so 12.5 shows as 12.50, on a green background.
            If autoCashoutLevel = 0 Then
                autoCashoutButton.Text = "Auto Cashout"
            Else
                autoCashoutButton.Text = $"Auto Cashout{vbCrLf}{currencySymbol}{autoCashoutLevel:0.00}"
                autoCashoutButton.BackColor = Color.LightGreen
            End If
            pricesHeaderRightPanel.Controls.Add(autoCashoutButton)


            countDownLabel = New Label
            countDownLabel.Left = 130
            countDownLabel.Top = 8
            countDownLabel.Width = 120
            countDownLabel.Height = 30
            countDownLabel.Font = New Font("Courier", 14, FontStyle.Bold)
            pricesHeaderRightPanel.Controls.Add(countDownLabel)


            popupLadderButton = New MyButton
            popupLadderButton.Text = "Ladder popup"
            popupLadderButton.Width = 100
            popupLadderButton.Height = 20
            popupLadderButton.Top = 40
            popupLadderButton.Left = 130
            popupLadderButton.useParentBackground = True
            popupLadderButton.BackColor = Color.LightGray
            pricesHeaderRightPanel.Controls.Add(popupLadderButton)

            manualRefreshButton = New MyButton
            manualRefreshButton.Text = "Refresh"
            manualRefreshButton.Width = 100
            manualRefreshButton.Height = 20
            manualRefreshButton.Top = 62
            manualRefreshButton.Left = 130
            manualRefreshButton.useParentBackground = True
            manualRefreshButton.BackColor = Color.LightGray
            pricesHeaderRightPanel.Controls.Add(manualRefreshButton)

            manualRefreshIcon = New PictureBox
            manualRefreshIcon.Width = 18
            manualRefreshIcon.Height = 18
            ' The refresh icon is read from the executable's embedded resource named after
            ' appNameSpace; pure white pixels are then made transparent so the header colour shows
            ' through.
            Dim clockImage As Bitmap = Image.FromStream(System.Reflection.Assembly.LoadFrom(Application.ExecutablePath).GetManifestResourceStream(appNameSpace & ".refresh.bmp"))
            clockImage.MakeTransparent(Color.FromArgb(255, 255, 255))
            manualRefreshIcon.Image = clockImage
            manualRefreshIcon.Left = 2
            manualRefreshIcon.Top = 66
            manualRefreshIcon.BackColor = My.Settings.gridInterfaceBackColor
            pricesHeaderRightPanel.Controls.Add(manualRefreshIcon)

            totalMatchedLabel.Left = 23
            totalMatchedLabel.Top = 66
            totalMatchedLabel.AutoSize = True
            totalMatchedLabel.Text = ""
            pricesHeaderRightPanel.Controls.Add(totalMatchedLabel)

            ' Two rows of three: the inner loop runs x from 0 to 2 and the outer y from 0 to 1, so
            ' i counts 0 to 5 along each row. Button i = 4 has y = 1 and x = 1, giving Top 5 + 30
            ' = 35 and Left 250 + 52 = 302.
            i = -1
            y = 0
            Do
                x = 0
                Do
                    i += 1
                    stdPresetBackStake(i) = New MyButton
                    stdPresetBackStake(i).useParentBackground = True
                    stdPresetBackStake(i).Top = (5 + (y * 30))
                    stdPresetBackStake(i).Left = (250 + (x * 52))
                    stdPresetBackStake(i).Width = 50
                    stdPresetBackStake(i).Height = 28
                    stdPresetBackStake(i).BackColor = My.Settings.backOddsColor
                    stdPresetBackStake(i).isBackButton = True
                    stdPresetBackStake(i).TextAlign = ContentAlignment.MiddleCenter
                    pricesHeaderRightPanel.Controls.Add(stdPresetBackStake(i))
                    ' The name ends in the index digit; stdPresetStakesDoubleClick reads it back
                    ' at character 16, just past the 15 letters of PresetBackStake, and both
                    ' handlers look for Back in it.
                    stdPresetBackStake(i).Name = "PresetBackStake" & CStr(i)
                    ' Click applies the stake; MouseDown is handled as well so its Clicks count
                    ' can be used to detect a double click.
                    AddHandler stdPresetBackStake(i).Click, AddressOf stdPresetStakesClick
                    AddHandler stdPresetBackStake(i).MouseDown, AddressOf stdPresetStakesDoubleClick
                    x += 1
                Loop Until x > 2
                y += 1
            Loop Until y > 1

            ' Same two-by-three layout for the lay buttons, shifted to Left 450 so the lay block
            ' starts 200 pixels right of the back block.
            i = -1
            y = 0
            Do
                x = 0
                Do
                    i += 1
                    stdPresetLayStake(i) = New MyButton
                    stdPresetLayStake(i).useParentBackground = True
                    stdPresetLayStake(i).Top = (5 + (y * 30))
                    stdPresetLayStake(i).Left = (450 + (x * 52))
                    stdPresetLayStake(i).Width = 50
                    stdPresetLayStake(i).Height = 28
                    stdPresetLayStake(i).BackColor = My.Settings.layOddsColor
                    stdPresetLayStake(i).isLayButton = True
                    stdPresetLayStake(i).TextAlign = ContentAlignment.MiddleCenter

                    pricesHeaderRightPanel.Controls.Add(stdPresetLayStake(i))
                    ' Here the index digit is character 15, after the 14 letters of
                    ' PresetLayStake.
                    stdPresetLayStake(i).Name = "PresetLayStake" & CStr(i)
                    AddHandler stdPresetLayStake(i).Click, AddressOf stdPresetStakesClick
                    AddHandler stdPresetLayStake(i).MouseDown, AddressOf stdPresetStakesDoubleClick
                    x += 1
                Loop Until x > 2
                y += 1
            Loop Until y > 1

            ' A zero setting counts as unset and takes its default, so the presets default to 5,
            ' 10, 20, 50, 100 and 200 and no preset button starts at zero.
            If My.Settings.AutoBackStake1 = 0 Then My.Settings.AutoBackStake1 = 5
            If My.Settings.AutoBackStake2 = 0 Then My.Settings.AutoBackStake2 = 10
            If My.Settings.AutoBackStake3 = 0 Then My.Settings.AutoBackStake3 = 20
            If My.Settings.AutoBackStake4 = 0 Then My.Settings.AutoBackStake4 = 50
            If My.Settings.AutoBackStake5 = 0 Then My.Settings.AutoBackStake5 = 100
            If My.Settings.AutoBackStake6 = 0 Then My.Settings.AutoBackStake6 = 200

            If My.Settings.AutoLayStake1 = 0 Then My.Settings.AutoLayStake1 = 5
            If My.Settings.AutoLayStake2 = 0 Then My.Settings.AutoLayStake2 = 10
            If My.Settings.AutoLayStake3 = 0 Then My.Settings.AutoLayStake3 = 20
            If My.Settings.AutoLayStake4 = 0 Then My.Settings.AutoLayStake4 = 50
            If My.Settings.AutoLayStake5 = 0 Then My.Settings.AutoLayStake5 = 100
            If My.Settings.AutoLayStake6 = 0 Then My.Settings.AutoLayStake6 = 200

            ' Button i shows setting i + 1; stdPresetStakesDoubleClick writes back through the
            ' same pairing.
            stdPresetBackStake(0).Text = My.Settings.AutoBackStake1
            stdPresetBackStake(1).Text = My.Settings.AutoBackStake2
            stdPresetBackStake(2).Text = My.Settings.AutoBackStake3
            stdPresetBackStake(3).Text = My.Settings.AutoBackStake4
            stdPresetBackStake(4).Text = My.Settings.AutoBackStake5
            stdPresetBackStake(5).Text = My.Settings.AutoBackStake6

            stdPresetLayStake(0).Text = My.Settings.AutoLayStake1
            stdPresetLayStake(1).Text = My.Settings.AutoLayStake2
            stdPresetLayStake(2).Text = My.Settings.AutoLayStake3
            stdPresetLayStake(3).Text = My.Settings.AutoLayStake4
            stdPresetLayStake(4).Text = My.Settings.AutoLayStake5
            stdPresetLayStake(5).Text = My.Settings.AutoLayStake6

            sortOrderLabel.Left = 650
            sortOrderLabel.Top = 50
            sortOrderLabel.Width = 55
            sortOrderLabel.Height = 12
            sortOrderLabel.Text = "Sort order"
            pricesHeaderRightPanel.Controls.Add(sortOrderLabel)


            ' Clearing first keeps repeated builds from duplicating the list. The item order is
            ' the index stored in runnerOrder, so 0 is Not sorted and 9 is Other; inserting or
            ' reordering items changes what a saved index means.
            gridSortOrder.Items.Clear()
            gridSortOrder.DropDownStyle = ComboBoxStyle.DropDownList
            gridSortOrder.Left = 707
            gridSortOrder.Top = 48
            gridSortOrder.Width = 130
            gridSortOrder.Height = 20
            gridSortOrder.Items.Add("Not sorted")
            gridSortOrder.Items.Add("Back prices")
            gridSortOrder.Items.Add("Lay prices")
            gridSortOrder.Items.Add("Saddlecloth number")
            gridSortOrder.Items.Add("Name")
            gridSortOrder.Items.Add("Stall draw low to high")
            gridSortOrder.Items.Add("Stall draw high to low")
            gridSortOrder.Items.Add("Total matched")
            gridSortOrder.Items.Add("SP")
            gridSortOrder.Items.Add("Other")
            ' The flag is set only around this assignment, marking the selection as one made from
            ' runnerOrder rather than by the user.
            ignoreSortOrderChange = True
            gridSortOrder.SelectedIndex = runnerOrder
            ignoreSortOrderChange = False
            pricesHeaderRightPanel.Controls.Add(gridSortOrder)
            gridSortOrder.Visible = True


            raceProgBar = New ProgressBar
            raceProgBar.Minimum = 0
            ' Step equals Maximum, so a single PerformStep fills the bar.
            raceProgBar.Maximum = predictedRaceTime
            raceProgBar.Step = predictedRaceTime
            ' The bar sits 12 pixels above the bottom of the header height: Top 72 for live
            ' markets and 137 for historic ones.
            raceProgBar.Top = pricesHeaderPanel.Height - 12
            raceProgBar.Left = 0
            raceProgBar.Width = pricesHeaderRightPanel.Width
            raceProgBar.Height = 10
            raceProgBar.BackColor = Color.Black
            raceProgBar.Visible = False
            pricesHeaderRightPanel.Controls.Add(raceProgBar)


            ' HistoricTimeLine is one control owned by MainForm; it is sized here only for
            ' top-level historic pages, and added to this header only when this tab is the
            ' selected one, since a control has one parent at a time.
            If historicMarket And IsNothing(parentTabPage) Then
                MainForm.HistoricTimeLine.Left = 0
                MainForm.HistoricTimeLine.Top = pricesHeaderPanel.Height - 63
                MainForm.HistoricTimeLine.Width = pricesHeaderRightPanel.Width
                MainForm.HistoricTimeLine.Height = 61
                If thisTabIndex = MainForm.TabControl1.SelectedIndex Then
                    pricesHeaderRightPanel.Controls.Add(MainForm.HistoricTimeLine)
                End If
            End If


            ' Greyhound info is loaded only when the market is greyhound racing, the user setting
            ' allows it and this page has it enabled.
            If greyhoundRacing And My.Settings.showGreyhoundInfo And enableGreyhoundInfo Then
                racingPostInfo = New GreyhoundInfo(currentMarket, eventStart, Me)
                racingPostInfo.loadRacingPostInfo()
            End If

            If My.Settings.myBetsDisplayed Then
                toggleBetsManagerDisplayed()
            End If

        Catch ex As Exception
            ' Any exception stops the remaining steps and is logged under the name
            ' createPricesControls.
            logDiagnostic(Me, "createPricesControls" & ex.ToString, Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' Copies a preset button's text into the Back Stake or Lay Stake column of every runner row.
    ''' Layout row 0 means this page's own BetsData; row n means the page at TabControl2 index n -
    ''' 1, so row 2 edits TabPages(1). That page's grid is redrawn, then its preset highlighting is
    ''' updated.
    ''' </summary>
    Public Sub stdPresetStakesClick(sender As Object, e As EventArgs)
        Dim thisRunner As Integer
        Dim myData As DataTable
        Dim myObject As betfairTabPage
        Try
            ' While this flag is set, highlightGridPresetStakes returns at once, so the highlight
            ' is not worked out against half-written stakes.
            gridStakesBeingPopulated = True

            If selectedLayoutRow = 0 Then
                myData = BetsData
                myObject = Me
            Else
                myData = DirectCast(TabControl2.TabPages(selectedLayoutRow - 1), betfairTabPage).BetsData
                myObject = DirectCast(TabControl2.TabPages(selectedLayoutRow - 1), betfairTabPage)
            End If
            gridInterface.editStakeBox.Visible = False
            ' InStr gives the match position and any non-zero position counts as true, so
            ' PresetBackStake3 takes this branch and PresetLayStake3 the next one.
            If InStr(sender.name, "Back") Then
                For thisRunner = 0 To myData.Rows.Count - 1
                    myData.Rows(thisRunner)("Back Stake") = sender.text
                Next
            End If
            If InStr(sender.name, "Lay") Then
                For thisRunner = 0 To myData.Rows.Count - 1
                    myData.Rows(thisRunner)("Lay Stake") = sender.text
                Next
            End If
            myObject.gridInterface.refreshCells()
            ' Cleared before highlighting, otherwise highlightGridPresetStakes would exit straight
            ' away.
            gridStakesBeingPopulated = False
            myObject.highlightGridPresetStakes()
        Catch ex As Exception

        End Try
        ' Reset again after the Try, so an exception that skips the reset above still leaves the
        ' flag cleared.
        gridStakesBeingPopulated = False
    End Sub

    ''' <summary>
    ''' Handles MouseDown on every preset button and acts only when Clicks exceeds one, that is on a
    ''' double click. The index digit is cut from the button name and a new stake is asked for. A
    ''' non-zero answer is written to the button and its paired setting, then applied to all runners
    ''' through stdPresetStakesClick.
    ''' </summary>
    Private Sub stdPresetStakesDoubleClick(sender As Object, e As MouseEventArgs)
        Dim index As Byte
        Dim newValue As Decimal
        Try
            gridInterface.editStakeBox.Visible = False
            If e.Clicks > 1 Then
                If InStr(sender.name, "Back") Then
                    index = Val(Mid(sender.name, 16, 1))
                    ' A zero from getVal leaves both the button and the setting as they were.
                    newValue = getVal(displayMyInputBox("Please enter new back stake", "Change preset stake", "", -1, -1))
                    If Not newValue = 0 Then
                        Select Case index
                            Case 0
                                stdPresetBackStake(index).Text = newValue
                                My.Settings.AutoBackStake1 = newValue
                            Case 1
                                stdPresetBackStake(index).Text = newValue
                                My.Settings.AutoBackStake2 = newValue
                            Case 2
                                stdPresetBackStake(index).Text = newValue
                                My.Settings.AutoBackStake3 = newValue
                            Case 3
                                stdPresetBackStake(index).Text = newValue
                                My.Settings.AutoBackStake4 = newValue
                            Case 4
                                stdPresetBackStake(index).Text = newValue
                                My.Settings.AutoBackStake5 = newValue
                            Case 5
                                stdPresetBackStake(index).Text = newValue
                                My.Settings.AutoBackStake6 = newValue
                        End Select
                        ' Passing the same sender means the click handler reads the new text just
                        ' written to this button.
                        Call stdPresetStakesClick(sender, e)
                    End If
                End If
                If InStr(sender.name, "Lay") Then
                    ' The lay name is one letter shorter than the back name, so the digit is read
                    ' one character earlier.
                    index = Val(Mid(sender.name, 15, 1))
                    newValue = getVal(displayMyInputBox("Please enter new lay stake", "Change preset stake", "", -1, -1))
                    If Not newValue = 0 Then
                        Select Case index
                            Case 0
                                stdPresetLayStake(index).Text = newValue
                                My.Settings.AutoLayStake1 = newValue
                            Case 1
                                stdPresetLayStake(index).Text = newValue
                                My.Settings.AutoLayStake2 = newValue
                            Case 2
                                stdPresetLayStake(index).Text = newValue
                                My.Settings.AutoLayStake3 = newValue
                            Case 3
                                stdPresetLayStake(index).Text = newValue
                                My.Settings.AutoLayStake4 = newValue
                            Case 4
                                stdPresetLayStake(index).Text = newValue
                                My.Settings.AutoLayStake5 = newValue
                            Case 5
                                stdPresetLayStake(index).Text = newValue
                                My.Settings.AutoLayStake6 = newValue
                        End Select
                        Call stdPresetStakesClick(sender, e)
                    End If
                End If
            End If
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Highlights the preset button whose value equals the stake every runner shares; if any runner
    ''' differs from row 0, none is highlighted. With back stakes 10, 10, 10 the button showing 10
    ''' lights up, while with 10, 20 none does. The buttons and flags belong to parentTabPage when
    ''' there is one, else to this page, while the stakes come from this page's BetsData.
    ''' </summary>
    Public Sub highlightGridPresetStakes()

        'If the back or lay stakes have not been entered can automatically highlight the preset stake

        Dim runnerIndx As Integer
        Dim atLeastOneMatched As Boolean
        Dim currentValue As Decimal
        Dim thisObject As betfairTabPage
        Try
            If IsNothing(parentTabPage) Then
                thisObject = Me
            Else
                thisObject = parentTabPage
            End If
            ' Nothing is done while stakes are being written, or when this page's layoutRow is not
            ' the row selected on the owning page.
            If thisObject.gridStakesBeingPopulated Or Not thisObject.selectedLayoutRow = layoutRow Then
                Exit Sub
            End If

            atLeastOneMatched = False
            ' With no runner rows, Rows(0) throws before the highlights are cleared, so the caught
            ' exception leaves the previous highlighting in place.
            currentValue = getVal(BetsData.Rows(0)("back stake").ToString)
            ' atLeastOneMatched becomes true as soon as any later runner's stake differs from row
            ' 0's.
            For runnerIndx = 1 To BetsData.Rows.Count - 1
                If Not getVal(BetsData.Rows(runnerIndx)("back stake").ToString) = currentValue Then
                    atLeastOneMatched = True
                End If
            Next

            ' All six are cleared first, so a button stays highlighted only if it matches the
            ' current shared stake.
            For runnerIndx = 0 To 5
                thisObject.stdPresetBackStake(runnerIndx).highlighted = False
            Next
            If Not atLeastOneMatched Then
                For runnerIndx = 0 To 5
                    ' The button text goes through getVal like the stake, so both sides are
                    ' compared as Decimal values.
                    If getVal(thisObject.stdPresetBackStake(runnerIndx).Text) = currentValue Then
                        thisObject.stdPresetBackStake(runnerIndx).highlighted = True
                    End If
                Next
            End If
            ' The lay side repeats the same test on the lay stake column and the lay buttons.
            atLeastOneMatched = False
            currentValue = getVal(BetsData.Rows(0)("lay stake").ToString)
            For runnerIndx = 1 To BetsData.Rows.Count - 1
                If Not getVal(BetsData.Rows(runnerIndx)("lay stake").ToString) = currentValue Then
                    atLeastOneMatched = True
                End If
            Next
            For runnerIndx = 0 To 5
                thisObject.stdPresetLayStake(runnerIndx).highlighted = False
            Next
            If Not atLeastOneMatched Then
                For runnerIndx = 0 To 5
                    If getVal(thisObject.stdPresetLayStake(runnerIndx).Text) = currentValue Then
                        thisObject.stdPresetLayStake(runnerIndx).highlighted = True
                    End If
                Next
            End If

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Raised by the bets refresh once the bets are in BetsManData, for the tab's bet engines
    ''' (TickOffset).
    ''' </summary>
    Public Sub raiseBetsUpdated(ByVal betsChanged As Boolean)
        ' With no handlers attached, RaiseEvent does nothing.
        RaiseEvent betsUpdated(Me, betsChanged)
    End Sub

    ''' <summary>
    ''' The status bar's tick offset panel follows the top-level page's Ticks, as its stop loss
    ''' panel follows the Stop loss page.
    ''' </summary>
    Private Sub tickOffset_OnValueChanged(sender As Object, e As EventArgs) Handles tickOffset.OnValueChanged
        ' Changes made while the page is being created, or on a page that has a parentTabPage,
        ' leave the status bar alone.
        If Not beingCreated AndAlso IsNothing(parentTabPage) Then showTickOffsetInStatusBar()
    End Sub

    ''' <summary>
    ''' Writes this page's Ticks to the status bar's tick offset panel.
    ''' </summary>
    Friend Sub showTickOffsetInStatusBar()
        ' Zero means the offset is off; any other value is shown as it is, so 3 reads Tick offset:
        ' 3.
        MainForm.StatusBarPanel4.Text = If(tickOffset.Value = 0, "Tick offset: off", "Tick offset: " & tickOffset.Value.ToString)
    End Sub

End Class
