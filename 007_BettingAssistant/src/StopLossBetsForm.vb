''' <summary>
''' Window of the stop loss bets of one tab page.
''' </summary>
''' <remarks>
''' One line per selection: the odds at which the position is closed, and whether that stop loss
''' is active. When the selection's last matched price reaches those odds, the tab's level profit
''' bet of the selection is placed and the stop loss goes inactive. Closing the window only hides
''' it, so its stop losses keep running.
''' </remarks>
Public Class StopLossBetsForm
    Inherits Form

    Private tb As betfairTabPage
    ''' <summary>
    ''' One entry per selection row: whether its stop loss is active.
    ''' </summary>
    Public stopLossActive() As Boolean

    Private lines As New FlowLayoutPanel
    ''' <summary>
    ''' The trigger odds box of each selection row that has a line.
    ''' </summary>
    Private triggerOdds As New Dictionary(Of Integer, NumericUpDown)
    Private activeBoxes As New Dictionary(Of Integer, CheckBox)

    Public Sub New(ByVal tb_ As betfairTabPage)
        tb = tb_
        ReDim stopLossActive(Math.Max(tb.BetsData.Rows.Count - 1, 0))
        Text = "Stop loss bets"
        Size = New Size(330, 220)
        lines.Dock = DockStyle.Fill
        lines.FlowDirection = FlowDirection.TopDown
        lines.WrapContents = False
        lines.AutoScroll = True
        Controls.Add(lines)
        AddHandler tb.pricesDisplayUpdated, AddressOf pricesDisplayUpdated
        AddHandler Disposed, Sub() RemoveHandler tb.pricesDisplayUpdated, AddressOf pricesDisplayUpdated
    End Sub

    ''' <summary>
    ''' Adds the line of BetsData row r, if it has none yet, with its stop loss active or not.
    ''' The trigger starts at the selection's last matched price.
    ''' </summary>
    Public Sub addSelection(ByVal r As Integer, ByVal active As Boolean)

        If r > stopLossActive.Length - 1 Then ReDim Preserve stopLossActive(r)
        If triggerOdds.ContainsKey(r) Then Exit Sub

        Dim line As New FlowLayoutPanel
        line.AutoSize = True
        line.WrapContents = False
        Dim name As New Label
        name.Text = tb.BetsData.Rows(r)("Selection").ToString
        name.Width = 140
        name.TextAlign = ContentAlignment.MiddleLeft
        Dim odds As New NumericUpDown
        odds.DecimalPlaces = 2
        odds.Minimum = 1.01D
        odds.Maximum = 1000
        odds.Increment = 0.01D
        odds.Width = 70
        Dim lastMatched As Decimal = getVal(tb.BetsData.Rows(r)("lastMatched").ToString)
        If lastMatched >= odds.Minimum And lastMatched <= odds.Maximum Then odds.Value = lastMatched
        Dim activeBox As New CheckBox
        activeBox.Text = "Active"
        activeBox.AutoSize = True
        activeBox.Checked = active
        stopLossActive(r) = active
        AddHandler activeBox.CheckedChanged, Sub() stopLossActive(r) = activeBox.Checked
        line.Controls.AddRange({name, odds, activeBox})
        lines.Controls.Add(line)
        triggerOdds.Add(r, odds)
        activeBoxes.Add(r, activeBox)

    End Sub

    ''' <summary>
    ''' Places the closing bet of each active stop loss whose odds were reached: a lay closes a
    ''' back position once the price drifts to the trigger or above, a back closes a lay position
    ''' once it shortens to the trigger or below.
    ''' </summary>
    Private Sub pricesDisplayUpdated(ByVal tb_ As betfairTabPage)

        Try
            For Each r As Integer In New List(Of Integer)(triggerOdds.Keys)
                If Not stopLossActive(r) Or r > tb.BetsData.Rows.Count - 1 Then Continue For
                Dim lastMatched As Decimal = getVal(tb.BetsData.Rows(r)("lastMatched").ToString)
                If lastMatched = 0 Then Continue For
                Dim betType As String = tb.BetsData.Rows(r)("LevelProfitBetType").ToString
                Dim stake As Decimal = getVal(tb.BetsData.Rows(r)("LevelProfitStake").ToString)
                If stake = 0 Then Continue For
                Dim trigger As Decimal = triggerOdds(r).Value
                If (betType = "L" And lastMatched >= trigger) Or (betType = "B" And lastMatched <= trigger) Then
                    activeBoxes(r).Checked = False
                    tb.backLaySelectionVerified(r, "Stop loss bet @ " & trigger.ToString, betType, tb.BetsData.Rows(r)("LevelProfitOdds").ToString, Format(stake, "0.00"), False, False, True, False, 0, "",
                                                0, False, False, 0D, -2D, False, 0, False, False, False, 0D, False, False, -1, False,
                                                False, False, False, False, False, False, Nothing, "", True, True, False)
                End If
            Next
        Catch ex As Exception
            logDiagnostic(tb, "Stop loss bets error" & vbLf & ex.ToString)
        End Try

    End Sub

    Private Sub StopLossBetsForm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        If e.CloseReason = CloseReason.UserClosing Then
            e.Cancel = True
            Hide()
        End If
    End Sub
End Class
