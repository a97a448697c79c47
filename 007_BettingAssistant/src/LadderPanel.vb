''' <summary>
''' Panel that shows one runner's ladder (lGrid) in the ladder interface or the ladder popup: the
''' runner's name and its profit if it wins above the ladder, the stake chosen from the presets
''' below it.
''' </summary>
Public Class LadderPanel
    Inherits Panel

    ''' <summary>
    ''' Runner name and the price its ladders are sorted by.
    ''' </summary>
    Public Structure runnerNameOddsStruc
        Public name As String
        Public odds As Decimal
    End Structure

    Public lGrid As myLadderGrid
    Public tb As betfairTabPage
    ''' <summary>
    ''' Position of the panel among the ladders of its window.
    ''' </summary>
    Public panelIndex As Integer
    Public popUp As Boolean
    ''' <summary>
    ''' Stakes of a ladder click, from the tab's preset stake buttons (presetStakeSelected).
    ''' </summary>
    Public backStake As Decimal
    Public layStake As Decimal

    Private WithEvents runnerLabel As LadderRunnerLabel
    Private stakeLabel As Label
    Private profitLabel As LadderRunnerProfitLabel
    Private WithEvents runnerMenu As ContextMenuStrip

    ''' <summary>
    ''' Raised when any ladder panel is created.
    ''' </summary>
    Public Shared Event newLadderCreated()
    ''' <summary>
    ''' Raised when the runner shown by any ladder panel changes.
    ''' </summary>
    Public Shared Event ladderSelectionChanged()

    ''' <summary>
    ''' A panel of height at (left, top) showing runner selecIndex of the tab's market in grid.
    ''' rowsColsChanged tells that the popup's ladders are being laid out again rather than opened.
    ''' </summary>
    Public Sub New(ByVal selecIndex As Integer, ByVal grid As myLadderGrid, ByVal tb_ As betfairTabPage, ByVal panelIndex_ As Integer,
                   ByVal height_ As Integer, ByVal left_ As Integer, ByVal top_ As Integer, ByVal popUp_ As Boolean, ByVal rowsColsChanged As Boolean)
        tb = tb_
        lGrid = grid
        panelIndex = panelIndex_
        popUp = popUp_
        BorderStyle = BorderStyle.FixedSingle

        runnerLabel = New LadderRunnerLabel With {.Dock = DockStyle.Top, .TextAlign = ContentAlignment.MiddleCenter, .AutoSize = False, .Height = 20}
        stakeLabel = New Label With {.Dock = DockStyle.Bottom, .TextAlign = ContentAlignment.MiddleCenter, .AutoSize = False, .Height = 18}
        profitLabel = New LadderRunnerProfitLabel With {.Dock = DockStyle.Top, .TextAlign = ContentAlignment.MiddleCenter, .AutoSize = False, .Height = 16}
        ' A ladder of the tab shows its runner's profit in the tab's label of that ladder.
        If Not popUp Then
            ReDim Preserve tb.ladderRunnerProfit(panelIndex)
            tb.ladderRunnerProfit(panelIndex) = profitLabel
        End If
        ' Sized from the ladder's own width before the ladder is docked into the panel, which
        ' would give it the panel's width.
        Width = grid.Width + 2
        grid.Dock = DockStyle.Fill
        Controls.Add(grid)
        Controls.Add(profitLabel)
        Controls.Add(runnerLabel)
        Controls.Add(stakeLabel)
        Height = height_
        Left = left_
        Top = top_

        runnerMenu = New ContextMenuStrip
        For i = 0 To tb.marketDetails.runners.Length - 1
            Dim itm As New ToolStripMenuItem(tb.marketDetails.runners(i).name) With {.Tag = i}
            AddHandler itm.Click, AddressOf runnerMenuItem_Click
            runnerMenu.Items.Add(itm)
        Next

        setSelection(selecIndex)
        RaiseEvent newLadderCreated()
    End Sub

    ''' <summary>
    ''' Shows runner selecIndex of the market in the ladder.
    ''' </summary>
    Private Sub setSelection(ByVal selecIndex As Integer)
        lGrid.selectionIndex = selecIndex
        lGrid.selecId = tb.marketDetails.runners(selecIndex).selectionId
        lGrid.lastPriceMatched = 0
        lGrid.priceHistory.Clear()
        runnerLabel.Text = tb.marketDetails.runners(selecIndex).name
    End Sub

    ''' <summary>
    ''' The runner's profit if it wins, over the matched bets of the market: green above nothing,
    ''' red below, blank without bets.
    ''' </summary>
    Public Sub showProfit(ByVal profit As String)
        If profitLabel.Text = profit Then Exit Sub
        profitLabel.Text = profit
        profitLabel.ForeColor = If(getVal(profit) < 0, Color.Red, Color.Green)
    End Sub

    Private Sub runnerLabel_Click(sender As Object, e As EventArgs) Handles runnerLabel.Click
        runnerMenu.Show(runnerLabel, New Point(0, runnerLabel.Height))
    End Sub

    Private Sub runnerMenuItem_Click(sender As Object, e As EventArgs)
        Dim selecIndex As Integer = CInt(CType(sender, ToolStripMenuItem).Tag)
        If selecIndex = lGrid.selectionIndex Then Exit Sub
        setSelection(selecIndex)
        lGrid.centerLadder = True
        lGrid.pricesUpdated(tb)
        RaiseEvent ladderSelectionChanged()
    End Sub

    ''' <summary>
    ''' Closes this runner's position at a level profit (its row of the tab's bets grid).
    ''' </summary>
    Public Sub takeLevelProfit()
        tb.TakeLevelProfit(lGrid.selectionIndex, False)
    End Sub

    ''' <summary>
    ''' Takes preset stake n (0 to 5) of the tab's back and lay preset buttons.
    ''' </summary>
    Public Sub presetStakeSelected(ByVal n As Integer)
        If IsNothing(tb.stdPresetBackStake) OrElse n > tb.stdPresetBackStake.Length - 1 OrElse IsNothing(tb.stdPresetBackStake(n)) Then Exit Sub
        backStake = getVal(tb.stdPresetBackStake(n).Text)
        If Not IsNothing(tb.stdPresetLayStake) AndAlso n <= tb.stdPresetLayStake.Length - 1 AndAlso Not IsNothing(tb.stdPresetLayStake(n)) Then layStake = getVal(tb.stdPresetLayStake(n).Text)
        stakeLabel.Text = "Back " & Format(backStake, "0.00") & "  Lay " & Format(layStake, "0.00")
    End Sub

    ''' <summary>
    ''' Shows the greyhound's card details (trap, form, trainer) loaded by the tab's GreyhoundInfo
    ''' under the runner's name.
    ''' </summary>
    Public Sub ratingsCalcd1()
        If IsNothing(tb.racingPostInfo) Then Exit Sub
        Dim info As GreyhoundInfo.greyhoundStruc = Nothing
        If Not tb.racingPostInfo.getGreyhound(lGrid.selecId, info) Then Exit Sub
        runnerLabel.Height = 34
        runnerLabel.Text = tb.marketDetails.runners(lGrid.selectionIndex).name & vbLf &
            "T" & info.trap & "  " & info.form & "  " & info.trainer
    End Sub
End Class
