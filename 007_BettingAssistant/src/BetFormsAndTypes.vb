''' <summary>
''' A call handed to the UI thread that takes nothing and returns nothing.
''' </summary>
Public Delegate Sub deferredResultWrapper()

''' <summary>
''' The bet that closes (greens up) the position on one selection: placed on betType at odds for
''' stake. RefreshBets keeps one a selection in greenUpBets.
''' </summary>
Public Class GreenUpBet
    ''' <summary>
    ''' Public and unvalidated: whoever fills greenUpBets sets all six fields, and nothing here
    ''' checks that odds or stake are positive.
    ''' </summary>
    Public selecId As Integer
    Public selecName As String
    Public handicap As Decimal
    Public betType As String
    Public odds As Decimal
    Public stake As Decimal
End Class

''' <summary>
''' Raises manualStopLossFired when the user fires a stop loss by hand on a selection of a market.
''' </summary>
Public Class ManualStopLoss
    ''' <summary>
    ''' A Shared event is attached on the class itself (AddHandler
    ''' ManualStopLoss.manualStopLossFired, ...), so one subscription hears every raise, and no
    ''' instance is ever needed.
    ''' </summary>
    Public Shared Event manualStopLossFired(ByVal selecId As Integer, ByVal marketId As Integer)
End Class

''' <summary>
''' Raises scoresUpdated when new tennis scores of an event came in.
''' </summary>
Public Class tennisScoresRefresher
    ''' <summary>
    ''' Shared like manualStopLossFired: handlers attach to the type, and the event carries only the
    ''' event id, so a handler must fetch the new scores itself.
    ''' </summary>
    Public Shared Event scoresUpdated(ByVal eventId As Integer)
End Class

''' <summary>
''' Raises tpdUpdated when new tracking data of a race came in.
''' </summary>
Public Class TotalPerformanceData
    ''' <summary>
    ''' Shared, so any form can listen without holding an instance; the TPDMarket argument is handed
    ''' to every handler as it is.
    ''' </summary>
    Public Shared Event tpdUpdated(ByVal market As TPDMarket)
End Class

''' <summary>
''' An odds box that steps along the exchange's price ladder of its tab's market (line markets
''' step by Increment).
''' </summary>
Public Class OddsNumericUpDown
    Inherits myNumericUpdown

    ''' <summary>
    ''' When tb is Nothing, or its market is not a line market, the arrows walk the odds ladder;
    ''' only a line market falls back to the plain NumericUpDown step of Increment.
    ''' </summary>
    Public tb As betfairTabPage
    ''' <summary>
    ''' Passed as given to getNextOdds and getPrevOdds so they can pick the price ladder of the
    ''' market kind; the box itself never reads these flags otherwise.
    ''' </summary>
    Public binaryMarket As Boolean
    Public asianMarket As Boolean

    ''' <summary>
    ''' Replaces the fixed Increment step with the next ladder price except on line markets, so
    ''' typed-in values are not rounded, only the arrow steps follow the ladder.
    ''' </summary>
    Public Overrides Sub UpButton()
        If Not IsNothing(tb) AndAlso tb.lineMarket Then
            MyBase.UpButton()
        Else
            ' NumericUpDown throws ArgumentOutOfRangeException when Value is set outside [Minimum,
            ' Maximum], so the next price is clamped first; with UpdateBetForm's Maximum of 1000,
            ' an up step from 1000 stays at 1000.
            Value = Math.Min(Maximum, Math.Max(Minimum, getNextOdds(Value, binaryMarket, asianMarket)))
        End If
    End Sub

    Public Overrides Sub DownButton()
        If Not IsNothing(tb) AndAlso tb.lineMarket Then
            MyBase.DownButton()
        Else
            ' Same clamp at the low end: with Minimum 1.01, a down step from 1.01 leaves the value
            ' at 1.01 whatever getPrevOdds returns.
            Value = Math.Min(Maximum, Math.Max(Minimum, getPrevOdds(Value, binaryMarket, asianMarket)))
        End If
    End Sub
End Class

''' <summary>
''' Confirms the odds and stake of a bet before it is placed or changed from the ladder: shows
''' the profit (or liability) of a back (lay), or on a binary market what closing at 0 and at 100
''' gives.
''' </summary>
Public Class UpdateBetForm
    Inherits Form

    ''' <summary>
    ''' updateProfit treats "B" as back and any other value as lay, so the caller must set this
    ''' before showing the form on a lay bet.
    ''' </summary>
    Public betType As String = "B"
    Public binaryMarket As Boolean
    Public asianMarket As Boolean
    Public lineMarket As Boolean
    Public lineMarketInterval As Integer

    ''' <summary>
    ''' WithEvents is what lets the Handles clauses below hook oddsInput.textBoxChanged and
    ''' stakeInput.TextChanged to updateProfit.
    ''' </summary>
    Friend WithEvents oddsInput As New OddsNumericUpDown
    Friend WithEvents stakeInput As New TextBox
    Friend Label1 As New Label
    Friend Label2 As New Label
    Friend Label3 As New Label
    Friend Label4 As New Label
    Friend Label5 As New Label
    Friend Close0Profit As New Label
    Friend Close100Profit As New Label
    Friend profitLabel As New Label
    Friend Button1 As New Button
    Friend Button2 As New Button

    ''' <summary>
    ''' Builds the dialog in code; the binary-market labels share profitLabel's row (y 70) and start
    ''' hidden, so only one of the two readouts should be visible at a time.
    ''' </summary>
    Public Sub New()
        FormBorderStyle = FormBorderStyle.FixedDialog
        MaximizeBox = False
        MinimizeBox = False
        StartPosition = FormStartPosition.CenterParent
        ClientSize = New Size(260, 170)
        Label2.Text = "Odds"
        Label2.SetBounds(10, 12, 60, 20)
        oddsInput.DecimalPlaces = 2
        ' These bounds are also the clamp limits OddsNumericUpDown applies when stepping, so the
        ' ladder can never leave 1.01 to 1000 here.
        oddsInput.Minimum = 1.01D
        oddsInput.Maximum = 1000
        oddsInput.SetBounds(80, 10, 90, 20)
        Label3.Text = "Stake"
        Label3.SetBounds(10, 42, 60, 20)
        stakeInput.SetBounds(80, 40, 90, 20)
        profitLabel.SetBounds(10, 70, 240, 20)
        Label4.Text = "Close at 0:"
        Label4.SetBounds(10, 70, 70, 20)
        Close0Profit.SetBounds(80, 70, 80, 20)
        Label5.Text = "Close at 100:"
        Label5.SetBounds(10, 92, 70, 20)
        Close100Profit.SetBounds(80, 92, 80, 20)
        For Each l As Label In {Label4, Label5, Close0Profit, Close100Profit}
            l.Visible = False
        Next
        Label1.SetBounds(10, 114, 240, 20)
        Button2.Text = "OK"
        ' With DialogResult set, a click closes a ShowDialog call and returns OK or Cancel;
        ' AcceptButton and CancelButton map Enter and Esc to the same buttons.
        Button2.DialogResult = DialogResult.OK
        Button2.SetBounds(90, 138, 75, 25)
        Button1.Text = "Cancel"
        Button1.DialogResult = DialogResult.Cancel
        Button1.SetBounds(175, 138, 75, 25)
        AcceptButton = Button2
        CancelButton = Button1
        Controls.AddRange({Label1, Label2, Label3, Label4, Label5, oddsInput, stakeInput, profitLabel, Close0Profit, Close100Profit, Button1, Button2})
    End Sub

    ''' <summary>
    ''' Recomputes from both inputs on every keystroke; getVal turns each text into a Decimal.
    ''' Non-binary: stake 10 at odds 3.5 shows "Profit/Liability: 25.00"; odds of 1 or less show
    ''' 0.00 rather than a negative figure.
    ''' </summary>
    Private Sub updateProfit()
        Dim odds As Decimal = getVal(oddsInput.textValue)
        Dim stake As Decimal = getVal(stakeInput.Text)
        If Not binaryMarket Then
            profitLabel.Text = "Profit/Liability: " & Format(If(odds > 1, stake * (odds - 1), 0), "0.00")
        Else
            ' Binary example: stake 2 at price 40 gives at0 = 80 and at100 = 2 × 60 = 120; a back
            ' then shows +80 in black and -120 in red.
            Dim at0 As Decimal = stake * odds
            Dim at100 As Decimal = stake * (100 - odds)
            ' A back gains when the price closes at 0 and loses at 100; a lay the other way round.
            Close0Profit.Text = currencySymbol & If(betType = "B", "", "-") & FormatNumber(at0)
            Close100Profit.Text = currencySymbol & If(betType = "B", "-", "") & FormatNumber(at100)
            Close0Profit.ForeColor = If(betType = "B", Color.Black, Color.Red)
            Close100Profit.ForeColor = If(betType = "B", Color.Red, Color.Black)
        End If
    End Sub

    ''' <summary>
    ''' textBoxChanged comes from myNumericUpdown and fires while the user types, before Value is
    ''' committed, which is why updateProfit reads the text.
    ''' </summary>
    Private Sub oddsInput_textBoxChanged() Handles oddsInput.textBoxChanged
        updateProfit()
    End Sub

    Private Sub stakeInput_TextChanged(sender As Object, e As EventArgs) Handles stakeInput.TextChanged
        updateProfit()
    End Sub
End Class

''' <summary>
''' The unmatched bets of one selection of a tab's market: their odds and stakes can be changed
''' (Update) or the bets cancelled.
''' </summary>
Public Class UnmatchedBets
    Inherits Form

    Public selecName As String

    ''' <summary>
    ''' The tab supplies the market id, the Australian-market flag, the exchange client and the
    ''' BetsData table used to find the selection id.
    ''' </summary>
    Private ReadOnly tb As betfairTabPage
    Private ReadOnly grid As New DataGridView
    Private WithEvents updateButton As New Button
    Private WithEvents cancelButton1 As New Button
    ''' <summary>
    ''' Row i of grid always shows bets(i): loadBets clears and fills both together, and
    ''' updateButton_Click pairs them by that index.
    ''' </summary>
    Private bets As New List(Of MUBet)

    Public Sub New(ByVal tb_ As betfairTabPage)
        tb = tb_
        FormBorderStyle = FormBorderStyle.SizableToolWindow
        StartPosition = FormStartPosition.Manual
        Size = New Size(360, 220)
        grid.SetBounds(4, 4, 336, 150)
        grid.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right Or AnchorStyles.Bottom
        ' Forbidding added or deleted rows keeps the grid's row count equal to bets.Count, which
        ' the index pairing relies on.
        grid.AllowUserToAddRows = False
        grid.AllowUserToDeleteRows = False
        grid.RowHeadersVisible = False
        grid.Columns.Add("Ref", "Ref")
        grid.Columns.Add("Type", "Type")
        grid.Columns.Add("Odds", "Odds")
        grid.Columns.Add("Stake", "Stake")
        ' Only Odds and Stake can be edited; Ref and Type identify the bet and are read back from
        ' bets, not from the grid.
        grid.Columns(0).ReadOnly = True
        grid.Columns(1).ReadOnly = True
        updateButton.Text = "Update"
        updateButton.SetBounds(184, 158, 75, 25)
        updateButton.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        cancelButton1.Text = "Cancel bets"
        cancelButton1.SetBounds(265, 158, 75, 25)
        cancelButton1.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        Controls.AddRange({grid, updateButton, cancelButton1})
    End Sub

    ''' <summary>
    ''' Loading waits for Shown because selecName is assigned after the constructor runs; loading
    ''' earlier would match no selection.
    ''' </summary>
    Private Sub UnmatchedBets_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        Text = "Unmatched bets: " & selecName
        loadBets()
    End Sub

    ''' <summary>
    ''' The selection id comes from BetsData by name: the last matching row wins, and with no match
    ''' selecId stays -1, so no bet passes the filter and the grid ends empty. Only unmatched (U)
    ''' bets of that selection are kept.
    ''' </summary>
    Private Sub loadBets()
        Try
            Dim selecId As Integer = -1
            For r As Integer = 0 To tb.BetsData.Rows.Count - 1
                If tb.BetsData.Rows(r)("Selection").ToString = selecName Then selecId = CInt(Val(tb.BetsData.Rows(r)("SelectionId").ToString))
            Next
            Dim resultCode As String = ""
            Dim all() As MUBet = tb.bf.exchApi.getCurrentBets(tb.currentMarketId, Nothing, Nothing, tb.ausMarket, tb, 30000, resultCode)
            ' Clearing happens before the Nothing check, so a failed fetch leaves an empty grid
            ' rather than stale rows that no longer pair with bets.
            bets.Clear()
            grid.Rows.Clear()
            If IsNothing(all) Then Exit Sub
            For Each b As MUBet In all
                If IsNothing(b) OrElse b.selectionId <> selecId OrElse b.betStatus <> BetStatusEnum.U Then Continue For
                bets.Add(b)
                grid.Rows.Add(b.betId, b.betType.ToString, b.price, b.size)
            Next
        Catch ex As Exception
            ' Errors are logged and swallowed; the form stays open with whatever the grid held
            ' when the exception was thrown.
            logDiagnostic(tb, "Error reading unmatched bets:" & ex.ToString, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Sends one UpdateBets only for rows whose odds or stake changed; a bet at 2.0 for 5 edited to
    ''' 2.2 gives oldPrice 2.0, newPrice 2.2, oldSize and newSize 5. The persistence type is kept as
    ''' it was.
    ''' </summary>
    Private Sub updateButton_Click(sender As Object, e As EventArgs) Handles updateButton.Click
        Try
            Dim upd As New List(Of UpdateBets)
            For i As Integer = 0 To bets.Count - 1
                Dim newPrice As Decimal = getVal(grid.Rows(i).Cells("Odds").Value)
                Dim newSize As Decimal = getVal(grid.Rows(i).Cells("Stake").Value)
                ' Both sides are compared as Decimal, so a cell left as it was never produces an
                ' update.
                If newPrice = CDec(bets(i).price) And newSize = CDec(bets(i).size) Then Continue For
                Dim u As New UpdateBets
                u.betId = bets(i).betId
                u.selectionId = bets(i).selectionId
                u.handicap = bets(i).handicap
                u.betType = bets(i).betType
                u.oldPrice = bets(i).price
                u.newPrice = newPrice
                u.oldSize = bets(i).size
                u.newSize = newSize
                u.oldBetPersistenceType = bets(i).betPersistenceType
                u.newBetPersistenceType = bets(i).betPersistenceType
                upd.Add(u)
            Next
            ' No request is sent when nothing changed, but loadBets still runs, which throws away
            ' any edits and shows the exchange's current state.
            If upd.Count > 0 Then tb.bf.updateBets(upd.ToArray, tb.currentMarketId, False, 0, tb.ausMarket, tb, 30000)
            loadBets()
        Catch ex As Exception
            logDiagnostic(tb, "Error updating unmatched bets:" & ex.ToString, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Cancels every listed bet for its whole remaining size in one request, whichever rows the
    ''' user selected.
    ''' </summary>
    Private Sub cancelButton1_Click(sender As Object, e As EventArgs) Handles cancelButton1.Click
        Try
            ' Returns before any service call when no bet is listed, so an empty cancel request is
            ' never sent.
            If bets.Count = 0 Then Exit Sub
            Dim canc(bets.Count - 1) As CancelBets
            For i As Integer = 0 To bets.Count - 1
                canc(i) = New CancelBets
                canc(i).betId = bets(i).betId
                canc(i).cancelAmount = bets(i).size
            Next
            tb.bf.cancelBets(canc, tb.currentMarketId, False, 0, tb.ausMarket, 30000)
            loadBets()
        Catch ex As Exception
            logDiagnostic(tb, "Error cancelling unmatched bets:" & ex.ToString, Nothing)
        End Try
    End Sub
End Class

''' <summary>
''' A cell of a SpinEditColumn: shows its number as text and is edited in a spin box.
''' </summary>
Public Class SpinEditCell
    Inherits DataGridViewTextBoxCell

    ''' <summary>
    ''' The grid reuses one editing control for every cell, so each edit must load this cell's value
    ''' into it; an empty cell starts at DefaultNewRowValue (0) and the value is clamped to the
    ''' control's range.
    ''' </summary>
    Public Overrides Sub InitializeEditingControl(ByVal rowIndex As Integer, ByVal initialFormattedValue As Object, ByVal dataGridViewCellStyle As DataGridViewCellStyle)
        MyBase.InitializeEditingControl(rowIndex, initialFormattedValue, dataGridViewCellStyle)
        Dim ctl As SpinEditEditingControl = CType(DataGridView.EditingControl, SpinEditEditingControl)
        Dim v As Decimal = getVal(If(IsNothing(Value), DefaultNewRowValue, Value))
        ctl.Value = Math.Min(ctl.Maximum, Math.Max(ctl.Minimum, v))
    End Sub

    ''' <summary>
    ''' The grid creates an instance of this type when editing starts and keeps it for later edits
    ''' of cells with the same EditType.
    ''' </summary>
    Public Overrides ReadOnly Property EditType As Type
        Get
            Return GetType(SpinEditEditingControl)
        End Get
    End Property

    ''' <summary>
    ''' Decimal makes the grid parse the edited text into a Decimal before storing it.
    ''' </summary>
    Public Overrides ReadOnly Property ValueType As Type
        Get
            Return GetType(Decimal)
        End Get
    End Property

    Public Overrides ReadOnly Property DefaultNewRowValue As Object
        Get
            Return 0D
        End Get
    End Property
End Class

''' <summary>
''' The spin box a SpinEditCell is edited in.
''' </summary>
Public Class SpinEditEditingControl
    Inherits NumericUpDown
    Implements IDataGridViewEditingControl

    ''' <summary>
    ''' grid, changed and row only back the IDataGridViewEditingControl properties below; the grid
    ''' sets and reads them during an edit.
    ''' </summary>
    Private grid As DataGridView
    Private changed As Boolean
    Private row As Integer

    Public Sub New()
        ' The full Decimal range means the clamp in SpinEditCell.InitializeEditingControl never
        ' alters a value the cell already holds.
        Minimum = Decimal.MinValue
        Maximum = Decimal.MaxValue
        DecimalPlaces = 2
    End Sub

    ''' <summary>
    ''' The grid reads this text when committing; the setter accepts whatever the grid hands in and
    ''' parses it with getVal.
    ''' </summary>
    Public Property EditingControlFormattedValue As Object Implements IDataGridViewEditingControl.EditingControlFormattedValue
        Get
            Return Value.ToString
        End Get
        Set(value As Object)
            Me.Value = getVal(value)
        End Set
    End Property

    Public Function GetEditingControlFormattedValue(context As DataGridViewDataErrorContexts) As Object Implements IDataGridViewEditingControl.GetEditingControlFormattedValue
        Return Value.ToString
    End Function

    Public Sub ApplyCellStyleToEditingControl(dataGridViewCellStyle As DataGridViewCellStyle) Implements IDataGridViewEditingControl.ApplyCellStyleToEditingControl
        Font = dataGridViewCellStyle.Font
        ForeColor = dataGridViewCellStyle.ForeColor
        BackColor = dataGridViewCellStyle.BackColor
    End Sub

    Public Property EditingControlRowIndex As Integer Implements IDataGridViewEditingControl.EditingControlRowIndex
        Get
            Return row
        End Get
        Set(value As Integer)
            row = value
        End Set
    End Property

    ''' <summary>
    ''' Arrows, Home and End stay in the spin box to move the caret or step the value instead of
    ''' moving the grid's current cell; any other key goes to the box only when the grid does not
    ''' claim it.
    ''' </summary>
    Public Function EditingControlWantsInputKey(key As Keys, dataGridViewWantsInputKey As Boolean) As Boolean Implements IDataGridViewEditingControl.EditingControlWantsInputKey
        Select Case key And Keys.KeyCode
            Case Keys.Left, Keys.Right, Keys.Up, Keys.Down, Keys.Home, Keys.End
                Return True
            Case Else
                Return Not dataGridViewWantsInputKey
        End Select
    End Function

    Public Sub PrepareEditingControlForEdit(selectAll As Boolean) Implements IDataGridViewEditingControl.PrepareEditingControlForEdit
        ' Selecting all text means the first typed character replaces the old value.
        If selectAll Then Me.[Select](0, Text.Length)
    End Sub

    ''' <summary>
    ''' False: a new value never changes the control's size, so the grid need not re-lay it out.
    ''' </summary>
    Public ReadOnly Property RepositionEditingControlOnValueChange As Boolean Implements IDataGridViewEditingControl.RepositionEditingControlOnValueChange
        Get
            Return False
        End Get
    End Property

    Public Property EditingControlDataGridView As DataGridView Implements IDataGridViewEditingControl.EditingControlDataGridView
        Get
            Return grid
        End Get
        Set(value As DataGridView)
            grid = value
        End Set
    End Property

    Public Property EditingControlValueChanged As Boolean Implements IDataGridViewEditingControl.EditingControlValueChanged
        Get
            Return changed
        End Get
        Set(value As Boolean)
            changed = value
        End Set
    End Property

    Public ReadOnly Property EditingPanelCursor As Cursor Implements IDataGridViewEditingControl.EditingPanelCursor
        Get
            Return MyBase.Cursor
        End Get
    End Property

    ''' <summary>
    ''' Marking the cell dirty tells the grid the edit changed something, so it pulls the formatted
    ''' value when editing ends; without it, a value set only by the arrows could be discarded.
    ''' </summary>
    Protected Overrides Sub OnValueChanged(e As EventArgs)
        changed = True
        If Not IsNothing(grid) Then grid.NotifyCurrentCellDirty(True)
        MyBase.OnValueChanged(e)
    End Sub
End Class
