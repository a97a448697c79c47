''' <summary>
''' The bets manager panel of a betfairTabPage, where new bets are entered before they are
''' placed.
''' </summary>
''' <remarks>
''' Each new bet is one line (newBetEntry) at the top of the panel: selection, back or lay, odds,
''' stake, persistence and whether the tab's tick offset, stop loss and fill or kill apply. Place
''' sends it through the tab's backLaySelectionVerified; X takes it away.
''' </remarks>
Public Class BetsManager
    Inherits Panel

    ''' <summary>
    ''' The persistence codes of PlaceBets.inPlayBetType, in order.
    ''' </summary>
    Private Shared ReadOnly persistenceNames() As String = {"None", "Keep", "SP", "Keep + offset", "SP + offset"}

    ''' <summary>
    ''' Adds a new bet line at the top. row is the BetsData row of the selection (the market grid
    ''' row, which also carries the handicap); a selectionId of 0 with selectionFixed False gives an empty line where the
    ''' selection is chosen. placeMarket marks a selection of the place market, spBet a starting
    ''' price bet, inPlay the persistence code, include whether the line is ticked for placing.
    ''' </summary>
    Public Sub addNewBet(ByVal selectionId As Integer, ByVal handicap As String, ByVal row As Integer, ByVal betType As String, ByVal odds As Decimal, ByVal stake As Decimal,
                         ByVal placeMarket As Boolean, ByVal spBet As Boolean, ByVal inPlay As Byte, ByVal include As Boolean,
                         ByVal tickOffset As Boolean, ByVal stopLoss As Boolean, ByVal fillKill As Boolean, ByVal selectionFixed As Boolean)

        Dim tb As betfairTabPage = getTabPage()
        Dim entry As New newBetEntry
        entry.selectionId = selectionId
        entry.row = row
        entry.placeMarket = placeMarket
        entry.spBet = spBet

        Dim x As Integer = 2
        If selectionFixed Then
            ' A place selection is found in BetsData by its id, since row is the win runner's.
            If placeMarket And Not IsNothing(tb) Then
                For r As Integer = 0 To tb.BetsData.Rows.Count - 1
                    If tb.BetsData.Rows(r)("SelectionId").ToString = selectionId.ToString Then
                        entry.row = r
                        Exit For
                    End If
                Next
            End If
            Dim name As New Label
            name.AutoSize = False
            name.Width = 110
            If Not IsNothing(tb) AndAlso entry.row < tb.BetsData.Rows.Count Then name.Text = tb.BetsData.Rows(entry.row)("Selection").ToString
            entry.Controls.Add(name)
            name.Location = New Point(x, 4)
        Else
            Dim selec As New ComboBox
            selec.DropDownStyle = ComboBoxStyle.DropDownList
            selec.Width = 110
            If Not IsNothing(tb) Then
                For r As Integer = 0 To tb.BetsData.Rows.Count - 1
                    selec.Items.Add(tb.BetsData.Rows(r)("Selection").ToString)
                Next
            End If
            AddHandler selec.SelectedIndexChanged, Sub()
                                                       entry.row = selec.SelectedIndex
                                                       entry.selectionId = CInt(getVal(tb.BetsData.Rows(entry.row)("SelectionId").ToString))
                                                   End Sub
            entry.Controls.Add(selec)
            selec.Location = New Point(x, 2)
        End If
        x += 112

        entry.betTypeBox.DropDownStyle = ComboBoxStyle.DropDownList
        entry.betTypeBox.Items.AddRange({"Back", "Lay"})
        entry.betTypeBox.Width = 50
        If betType = "B" Then entry.betTypeBox.SelectedIndex = 0
        If betType = "L" Then entry.betTypeBox.SelectedIndex = 1
        entry.betTypeBox.Location = New Point(x, 2)
        x += 52
        entry.oddsBox.Width = 45
        If odds <> 0 Then entry.oddsBox.Text = odds.ToString
        entry.oddsBox.Location = New Point(x, 2)
        x += 47
        entry.stakeBox.Width = 50
        If stake <> 0 Then entry.stakeBox.Text = stake.ToString
        entry.stakeBox.Location = New Point(x, 2)
        x += 52
        entry.persistenceBox.DropDownStyle = ComboBoxStyle.DropDownList
        entry.persistenceBox.Items.AddRange(persistenceNames)
        entry.persistenceBox.Width = 90
        If inPlay < persistenceNames.Length Then entry.persistenceBox.SelectedIndex = inPlay
        entry.persistenceBox.Location = New Point(x, 2)
        x += 92

        entry.includeBox.Checked = include
        entry.tickOffsetBox.Checked = tickOffset
        entry.stopLossBox.Checked = stopLoss
        entry.fillKillBox.Checked = fillKill
        For Each cb As CheckBox In {entry.includeBox, entry.tickOffsetBox, entry.stopLossBox, entry.fillKillBox}
            cb.AutoSize = True
            cb.Location = New Point(x, 4)
            entry.Controls.Add(cb)
            x += cb.PreferredSize.Width + 2
        Next

        Dim placeButton As New Button
        placeButton.Text = "Place"
        placeButton.Width = 45
        placeButton.Location = New Point(x, 1)
        AddHandler placeButton.Click, Sub() placeNewBet(entry)
        x += 47
        Dim removeButton As New Button
        removeButton.Text = "X"
        removeButton.Width = 22
        removeButton.Location = New Point(x, 1)
        AddHandler removeButton.Click, Sub() removeNewBet(entry)

        entry.Controls.AddRange({entry.betTypeBox, entry.oddsBox, entry.stakeBox, entry.persistenceBox, placeButton, removeButton})
        entry.Height = 26
        entry.Dock = DockStyle.Top
        Controls.Add(entry)
        ' Docking starts from the end of the collection, so the line at index 0 is the lowest;
        ' each line added goes below those added before it.
        entry.BringToFront()

    End Sub

    ''' <summary>
    ''' Puts the focus on the stake of the top new bet.
    ''' </summary>
    Public Sub focusTopNewBet()

        For i As Integer = Controls.Count - 1 To 0 Step -1
            Dim entry As newBetEntry = TryCast(Controls(i), newBetEntry)
            If Not IsNothing(entry) Then
                entry.stakeBox.Focus()
                entry.stakeBox.SelectAll()
                Exit Sub
            End If
        Next

    End Sub

    ''' <summary>
    ''' Places a ticked line through the tab with its own persistence, and the tab's tick offset,
    ''' stop loss and fill or kill where ticked; the line then goes.
    ''' </summary>
    Private Sub placeNewBet(ByVal entry As newBetEntry)

        Dim tb As betfairTabPage = getTabPage()
        If IsNothing(tb) Or Not entry.includeBox.Checked Or entry.betTypeBox.SelectedIndex < 0 Or entry.row < 0 Or entry.selectionId = 0 Then Exit Sub
        Dim betType As String = If(entry.betTypeBox.SelectedIndex = 0, "B", "L")
        Dim tickOffset As Integer = If(entry.tickOffsetBox.Checked, -1, 0)
        Dim fillKill As Decimal = If(entry.fillKillBox.Checked, -1D, -2D)
        Dim stopLoss As Integer = If(entry.stopLossBox.Checked, -1, 0)
        Dim persistence As Integer = Math.Max(entry.persistenceBox.SelectedIndex, 0)
        tb.backLaySelectionVerified(entry.row, "Bets manager", betType, entry.oddsBox.Text, entry.stakeBox.Text, entry.spBet, False, False, False, entry.selectionId, "",
                                    tickOffset, False, False, 0D, fillKill, False, stopLoss, False, False, False, 0D, False, False, persistence, False,
                                    False, False, False, False, False, False, Nothing, "", False, True, False)
        removeNewBet(entry)

    End Sub

    Private Sub removeNewBet(ByVal entry As newBetEntry)

        Controls.Remove(entry)
        entry.Dispose()

    End Sub

    Private Function getTabPage() As betfairTabPage

        Dim c As Control = Parent
        Do Until IsNothing(c) OrElse TypeOf c Is betfairTabPage
            c = c.Parent
        Loop
        Return CType(c, betfairTabPage)

    End Function

    ''' <summary>
    ''' One new bet line.
    ''' </summary>
    Private Class newBetEntry
        Inherits Panel

        Public selectionId As Integer
        Public row As Integer
        Public placeMarket As Boolean
        Public spBet As Boolean
        Public betTypeBox As New ComboBox
        Public oddsBox As New TextBox
        Public stakeBox As New TextBox
        Public persistenceBox As New ComboBox
        Public includeBox As New CheckBox With {.Text = "Place"}
        Public tickOffsetBox As New CheckBox With {.Text = "Offset"}
        Public stopLossBox As New CheckBox With {.Text = "Stop loss"}
        Public fillKillBox As New CheckBox With {.Text = "Fill/kill"}
    End Class

End Class
