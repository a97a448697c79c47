''' <summary>
''' A panel that edits the stop loss settings for the betfairTabPage held in tb_. The stop loss is
''' either a tick distance or an odds level, chosen by RadioButton1 or RadioButton2, with extra
''' options for sliding, level loss, chasing and cancelling at in-play. When tb_ is a top-level page
''' (its parentTabPage is Nothing), most handlers copy the changed setting into the
''' stopLossOptionsPanel of each child page in tb_.TabControl2 whose parent matches the tab selected
''' in MainForm.TabControl1. The tick value is instead pushed to every child, and the top-level
''' value is shown in MainForm.StatusBarPanel5. Child panels receiving these copies run the same
''' handlers, but they stop at the parentTabPage check, so the copying goes only one level deep.
''' </summary>
Public Class StopLossOptionsPanel
    ''' <summary>
    ''' Owning tab page, assigned from outside this class; the handlers read its parentTabPage,
    ''' TabControl2, selectedLayoutRow and masterTopRightPanel.
    ''' </summary>
    Public tb_ As betfairTabPage

    Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Cancel.useParentBackground = True
    End Sub

    ''' <summary>
    ''' Both mode buttons route to showOptions, so a switch that changes both buttons runs it once
    ''' for each.
    ''' </summary>
    Private Sub RadioButton1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton1.CheckedChanged
        showOptions()
    End Sub

    Private Sub RadioButton2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton2.CheckedChanged
        showOptions()
    End Sub

    Private Sub showOptions()

        ' Tick mode shows only the Ticks input; odds mode shows only the Odds input.
        If RadioButton1.Checked = True Then
            Label1.Visible = True
            Ticks.Visible = True
            Label2.Visible = False
            Odds.Visible = False
        Else
            Label1.Visible = False
            Ticks.Visible = False
            Label2.Visible = True
            Odds.Visible = True

            ' In odds mode the stop loss cannot stay enabled while getVal reads the odds text as
            ' 0, and percentage ticks are cleared because they only make sense in tick mode.
            If getVal(Odds.Text) = 0 Then
                StopLossEnabled.Checked = False
            End If
            TicksAsPerc.Checked = False
        End If

        ' synchronize other panels
        Try
            ' Only a top-level page pushes its mode to children, and only to children of the
            ' currently selected main tab; the Catch swallows any error, which leaves the
            ' remaining children unsynced.
            If Not IsNothing(tb_) AndAlso IsNothing(tb_.parentTabPage) Then
                If tb_.TabControl2.TabCount <> 0 Then
                    For i = 0 To tb_.TabControl2.TabCount - 1
                        Dim tb As betfairTabPage
                        tb = tb_.TabControl2.TabPages(i)
                        ' Setting a child's button raises that child's own CheckedChanged and
                        ' showOptions, which shows the right inputs there but does not recurse,
                        ' because the child has a parentTabPage.
                        If tb.parentTabPage.uniqueId = CType(MainForm.TabControl1.TabPages(MainForm.TabControl1.SelectedIndex), betfairTabPage).uniqueId Then tb.stopLossOptionsPanel.RadioButton1.Checked = tb_.stopLossOptionsPanel.RadioButton1.Checked
                        If tb.parentTabPage.uniqueId = CType(MainForm.TabControl1.TabPages(MainForm.TabControl1.SelectedIndex), betfairTabPage).uniqueId Then tb.stopLossOptionsPanel.RadioButton2.Checked = tb_.stopLossOptionsPanel.RadioButton2.Checked
                    Next
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' The value 0 means the stop loss is off. Setting 0 only unchecks StopLossEnabled and leaves
    ''' Ticks alone, so after setting 5 and then 0 the getter returns 0 while Ticks still shows 5.
    ''' </summary>
    Public Property stopLoss() As Integer
        Get
            If Me.StopLossEnabled.Checked Then Return Me.Ticks.Value Else Return 0
        End Get
        Set(ByVal Value As Integer)
            If Value = 0 Then
                StopLossEnabled.Checked = False
            Else
                Ticks.Value = Value
                StopLossEnabled.Checked = True
            End If
        End Set
    End Property

    ''' <summary>
    ''' Returns the parsed odds whenever the stop loss is enabled, whichever mode is selected;
    ''' callers must check the mode themselves.
    ''' </summary>
    Public ReadOnly Property stopLossOdds() As Decimal
        Get
            If Me.StopLossEnabled.Checked Then Return getVal(Me.Odds.Text) Else Return 0
        End Get
    End Property

    Private Sub Enabled_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles StopLossEnabled.CheckedChanged
        ' Refuses to enable odds mode without odds. Unchecking re-enters this handler with Checked
        ' False, which refreshes the status bar before the outer call refreshes it again.
        If StopLossEnabled.Checked = True And RadioButton2.Checked = True And getVal(Odds.Text) = 0 Then
            StopLossEnabled.Checked = False
            MsgBox("Cannot enable stop loss. Odds not entered.", MsgBoxStyle.SystemModal)
        End If
        updateStopLossStatBar()
    End Sub

    Private Sub Odds_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Odds.TextChanged
        ' Empty or zero odds disable the stop loss in either mode, then the odds text is copied to
        ' matching children.
        If getVal(Odds.Text) = 0 Then
            StopLossEnabled.Checked = False
        End If

        ' synchronize other panels
        Try
            ' This handler does not check tb_ for Nothing; the surrounding Try absorbs that case.
            If IsNothing(tb_.parentTabPage) Then
                If tb_.TabControl2.TabCount <> 0 Then
                    For i = 0 To tb_.TabControl2.TabCount - 1
                        Dim tb As betfairTabPage
                        tb = tb_.TabControl2.TabPages(i)
                        If tb.parentTabPage.uniqueId = CType(MainForm.TabControl1.TabPages(MainForm.TabControl1.SelectedIndex), betfairTabPage).uniqueId Then tb.stopLossOptionsPanel.Odds.Text = tb_.stopLossOptionsPanel.Odds.Text
                    Next
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub Cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel.Click
        Try
            ' Layout row 0 is this page itself, and row n maps to child page n-1. For example, row
            ' 2 clears the stop loss on TabControl2.TabPages(1). Focus then returns to the master
            ' panel.
            If tb_.selectedLayoutRow = 0 Then
                tb_.clearStopLoss("")
            Else
                CType(tb_.TabControl2.TabPages(tb_.selectedLayoutRow - 1), betfairTabPage).clearStopLoss("")
            End If
            tb_.masterTopRightPanel.Focus()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Tick changes refresh the status bar and push the new value to the child panels.
    ''' </summary>
    Private Sub Ticks_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Ticks.OnValueChanged
        updateStopLossStatBar()
    End Sub

    Private Sub Sliding_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Sliding.CheckedChanged
        Try
            If IsNothing(tb_.parentTabPage) Then
                If tb_.TabControl2.TabCount <> 0 Then
                    For i = 0 To tb_.TabControl2.TabCount - 1
                        Dim tb As betfairTabPage
                        tb = tb_.TabControl2.TabPages(i)
                        If tb.parentTabPage.uniqueId = CType(MainForm.TabControl1.TabPages(MainForm.TabControl1.SelectedIndex), betfairTabPage).uniqueId Then tb.stopLossOptionsPanel.Sliding.Checked = tb_.stopLossOptionsPanel.Sliding.Checked
                    Next
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub TicksAsPerc_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TicksAsPerc.CheckedChanged
        ' Percentage ticks are rejected in odds mode. Unchecking re-enters this handler with
        ' Checked False, and that nested call performs the sync, so Exit Sub prevents a second
        ' sync.
        If RadioButton2.Checked = True And TicksAsPerc.Checked = True Then
            TicksAsPerc.Checked = False
            Exit Sub
        End If

        ' synchronize other panels
        If IsNothing(tb_.parentTabPage) Then
            If tb_.TabControl2.TabCount <> 0 Then
                ' This handler has no Try, unlike most of the other sync handlers, so an exception
                ' raised while copying reaches the caller.
                For i = 0 To tb_.TabControl2.TabCount - 1
                    Dim tb As betfairTabPage
                    tb = tb_.TabControl2.TabPages(i)
                    If tb.parentTabPage.uniqueId = CType(MainForm.TabControl1.TabPages(MainForm.TabControl1.SelectedIndex), betfairTabPage).uniqueId Then tb.stopLossOptionsPanel.TicksAsPerc.Checked = tb_.stopLossOptionsPanel.TicksAsPerc.Checked
                Next
            End If
        End If
    End Sub

    Private Sub updateStopLossStatBar()
        Try
            ' Only a top-level page updates the status bar and children. A child that receives the
            ' value re-enters this method through its own handlers and returns at this check.
            If Not IsNothing(tb_) AndAlso IsNothing(tb_.parentTabPage) Then
                If tb_.stopLossOptionsPanel.stopLoss <> 0 Then
                    ' With the stop loss enabled at 8 ticks, this shows "Stop loss: 8".
                    MainForm.StatusBarPanel5.Text = "Stop loss: " & tb_.stopLossOptionsPanel.stopLoss
                Else
                    MainForm.StatusBarPanel5.Text = "Stop loss: off"
                End If
                If tb_.TabControl2.TabCount <> 0 Then
                    ' Unlike the other settings, the tick value is pushed to every child page, not
                    ' just those under the selected main tab, and setting 0 disables each child's
                    ' stop loss.
                    For i = 0 To tb_.TabControl2.TabCount - 1
                        CType(tb_.TabControl2.TabPages(i), betfairTabPage).stopLossOptionsPanel.stopLoss = tb_.stopLossOptionsPanel.stopLoss
                    Next
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Copies the level loss choice to children of the selected main tab; like TicksAsPerc, this
    ''' handler has no Try around the copying.
    ''' </summary>
    Private Sub LevelLoss_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LevelLoss.CheckedChanged

        ' synchronize other panels
        If IsNothing(tb_.parentTabPage) Then
            If tb_.TabControl2.TabCount <> 0 Then
                For i = 0 To tb_.TabControl2.TabCount - 1
                    Dim tb As betfairTabPage
                    tb = tb_.TabControl2.TabPages(i)
                    If tb.parentTabPage.uniqueId = CType(MainForm.TabControl1.TabPages(MainForm.TabControl1.SelectedIndex), betfairTabPage).uniqueId Then tb.stopLossOptionsPanel.LevelLoss.Checked = tb_.stopLossOptionsPanel.LevelLoss.Checked
                Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' Copies the chase option to matching children, with errors swallowed by the Catch.
    ''' </summary>
    Private Sub ChaseIfUnmatched_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChaseIfUnmatched.CheckedChanged
        Try
            If IsNothing(tb_.parentTabPage) Then
                If tb_.TabControl2.TabCount <> 0 Then
                    For i = 0 To tb_.TabControl2.TabCount - 1
                        Dim tb As betfairTabPage
                        tb = tb_.TabControl2.TabPages(i)
                        If tb.parentTabPage.uniqueId = CType(MainForm.TabControl1.TabPages(MainForm.TabControl1.SelectedIndex), betfairTabPage).uniqueId Then tb.stopLossOptionsPanel.ChaseIfUnmatched.Checked = tb_.stopLossOptionsPanel.ChaseIfUnmatched.Checked
                    Next
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Copies the chase delay value to matching children, with errors swallowed by the Catch.
    ''' </summary>
    Private Sub ChaseDelay_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChaseDelay.OnValueChanged
        Try
            If IsNothing(tb_.parentTabPage) Then
                If tb_.TabControl2.TabCount <> 0 Then
                    For i = 0 To tb_.TabControl2.TabCount - 1
                        Dim tb As betfairTabPage
                        tb = tb_.TabControl2.TabPages(i)
                        If tb.parentTabPage.uniqueId = CType(MainForm.TabControl1.TabPages(MainForm.TabControl1.SelectedIndex), betfairTabPage).uniqueId Then tb.stopLossOptionsPanel.ChaseDelay.Value = tb_.stopLossOptionsPanel.ChaseDelay.Value
                    Next
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Copies the cancel-at-in-play option to matching children, with errors swallowed by the
    ''' Catch.
    ''' </summary>
    Private Sub CancelAtInPlay_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CancelAtInPlay.CheckedChanged
        Try
            If IsNothing(tb_.parentTabPage) Then
                If tb_.TabControl2.TabCount <> 0 Then
                    For i = 0 To tb_.TabControl2.TabCount - 1
                        Dim tb As betfairTabPage
                        tb = tb_.TabControl2.TabPages(i)
                        If tb.parentTabPage.uniqueId = CType(MainForm.TabControl1.TabPages(MainForm.TabControl1.SelectedIndex), betfairTabPage).uniqueId Then tb.stopLossOptionsPanel.CancelAtInPlay.Checked = tb_.stopLossOptionsPanel.CancelAtInPlay.Checked
                    Next
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub

End Class
