''' <summary>
''' Lets the user pick display colours for the betting windows and writes each choice straight into
''' My.Settings. Each swatch label's click opens the shared ColorDialog1; on OK the matching setting
''' and the swatch are updated, and the shared colorPrefsChanged event is raised so other windows
''' can repaint. For two-colour swatches, a left click sets the back colour and any other button
''' sets the fore colour. The two theme buttons overwrite every setting at once, then call setColors
''' to resync the swatches, push the betting-options colours to MainForm, and raise the event.
''' setColors is the only path that reads settings back into the swatches, so it runs on load and
''' after each theme.
''' </summary>
Public Class ColorPrefs
    ''' <summary>
    ''' Shared, so listeners can subscribe without a reference to an open ColorPrefs instance. It is
    ''' raised only after a colour has been written to My.Settings, so handlers can read the new
    ''' values.
    ''' </summary>
    Public Shared Event colorPrefsChanged()

    ''' <summary>
    ''' Lay odds has a single colour, so the mouse button is ignored. Cancelling the dialog leaves
    ''' the setting, the swatch and the listeners untouched.
    ''' </summary>
    Private Sub Label4_Click(sender As Object, e As EventArgs) Handles Label4.Click
        If ColorDialog1.ShowDialog() = DialogResult.OK Then
            My.Settings.layOddsColor = ColorDialog1.Color
            Label4.BackColor = ColorDialog1.Color
            RaiseEvent colorPrefsChanged()
        End If
    End Sub

    ''' <summary>
    ''' Same single-colour flow as the lay swatch, but for back odds.
    ''' </summary>
    Private Sub Label3_Click(sender As Object, e As EventArgs) Handles Label3.Click
        If ColorDialog1.ShowDialog() = DialogResult.OK Then
            My.Settings.backOddsColor = ColorDialog1.Color
            Label3.BackColor = ColorDialog1.Color
            RaiseEvent colorPrefsChanged()
        End If
    End Sub

    ''' <summary>
    ''' Swatches are filled from My.Settings only after the handle exists. Setting TopMost to True
    ''' and then False brings the window to the front once without keeping it pinned above other
    ''' windows.
    ''' </summary>
    Private Sub ColorPrefs_Load(sender As Object, e As EventArgs) Handles Me.Load
        setWindowTitleDarkMode(Me.Handle)
        Me.TopMost = True
        Me.TopMost = False
        setColors()
    End Sub

    ''' <summary>
    ''' Copies every stored colour onto its swatch, using BackColor and, for two-colour items,
    ''' ForeColor. The swatches are the only display of the current values here, so this must run
    ''' after any bulk change to the settings, or they will show stale colours.
    ''' </summary>
    Private Sub setColors()
        Label4.BackColor = My.Settings.layOddsColor
        Label3.BackColor = My.Settings.backOddsColor
        Label6.BackColor = My.Settings.selecBackColor
        Label6.ForeColor = My.Settings.selecForeColor
        Label8.BackColor = My.Settings.bettingOptionsBackColor
        Label8.ForeColor = My.Settings.bettingOptionsForeColor
        Label11.BackColor = My.Settings.inRunningTabBackColor
        Label11.ForeColor = My.Settings.inRunningTabForeColor
        LadderPrices.BackColor = My.Settings.ladderPricesBackColour
        LadderPrices.ForeColor = My.Settings.ladderPricesForeColour
        LadderGridColor.BackColor = My.Settings.LadderGridColor
        MainMenuColor.BackColor = My.Settings.mainMenuBackColor
        MainMenuColor.ForeColor = My.Settings.mainMenuForeColor
        StatusBarColor.BackColor = My.Settings.statusBarBackColor
        StatusBarColor.ForeColor = My.Settings.statusBarForeColor
        QuickPickColor.BackColor = My.Settings.quickPickBackColor
        QuickPickColor.ForeColor = My.Settings.quickPickForeColor
        MarketTreeColor.BackColor = My.Settings.marketTreeBackColor
        MarketTreeColor.ForeColor = My.Settings.marketTreeForeColor
        BetsManagerColor.BackColor = My.Settings.betsManagerBackColor
        BetsManagerColor.ForeColor = My.Settings.betsManagerForeColor
        GridInterfaceColor.BackColor = My.Settings.gridInterfaceBackColor
        GridInterfaceColor.ForeColor = My.Settings.gridInterfaceForeColor
        LadderInterfaceColor.BackColor = My.Settings.ladderInterfaceBackColor
        LadderInterfaceColor.ForeColor = My.Settings.ladderInterfaceForeColor
    End Sub

    ''' <summary>
    ''' Closing needs no save step, because each accepted colour was already written to My.Settings
    ''' when it was picked.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' The EventArgs is treated as MouseEventArgs to read which button was used. The dialog opens
    ''' first and the button is checked only after OK: for example, a right click followed by
    ''' choosing yellow sets selecForeColor, while a left click with the same choice sets
    ''' selecBackColor.
    ''' </summary>
    Private Sub Label6_Click(sender As Object, e As EventArgs) Handles Label6.Click
        Dim mouseE As MouseEventArgs = e
        If ColorDialog1.ShowDialog() = DialogResult.OK Then
            If mouseE.Button = Windows.Forms.MouseButtons.Left Then
                My.Settings.selecBackColor = ColorDialog1.Color
                Label6.BackColor = ColorDialog1.Color
            Else
                My.Settings.selecForeColor = ColorDialog1.Color
                Label6.ForeColor = ColorDialog1.Color
            End If
            RaiseEvent colorPrefsChanged()
        End If
    End Sub

    ''' <summary>
    ''' Light theme. Only the odds colours and the betting-options back colour depend on themeNo,
    ''' which is fixed at 1 here. Every other setting below gets the same value whatever themeNo is.
    ''' </summary>
    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        Dim themeNo = 1
        Select Case themeNo
            Case 1
                My.Settings.backOddsColor = Color.FromArgb(200, 208, 228)
                My.Settings.layOddsColor = Color.FromArgb(228, 184, 214)
                My.Settings.bettingOptionsBackColor = Color.FromArgb(200, 208, 228)
            Case 2, 3
                My.Settings.backOddsColor = Color.FromArgb(253, 229, 185)
                My.Settings.layOddsColor = Color.FromArgb(233, 242, 225)
                My.Settings.bettingOptionsBackColor = Color.FromArgb(231, 150, 250)
        End Select
        ' Mostly light greys with black text. ladderPricesBackColour and ladderPricesForeColour
        ' are not touched, so the ladder price colours survive a theme change.
        My.Settings.bettingOptionsForeColor = Color.Black
        My.Settings.selecBackColor = Color.DarkBlue
        My.Settings.selecForeColor = Color.Yellow
        My.Settings.inRunningTabBackColor = Color.Green
        My.Settings.inRunningTabForeColor = Color.White
        My.Settings.LadderGridColor = Color.FromArgb(240, 240, 240)
        My.Settings.mainMenuBackColor = Color.FromArgb(200, 200, 200)
        My.Settings.mainMenuForeColor = Color.Black
        My.Settings.statusBarBackColor = Color.FromArgb(220, 220, 220)
        My.Settings.statusBarForeColor = Color.Black
        My.Settings.quickPickBackColor = Color.FromArgb(240, 240, 240)
        My.Settings.quickPickForeColor = Color.Black
        My.Settings.marketTreeBackColor = Color.FromArgb(240, 240, 240)
        My.Settings.marketTreeForeColor = Color.Black
        My.Settings.betsManagerBackColor = Color.FromArgb(200, 200, 200)
        My.Settings.betsManagerForeColor = Color.Black
        My.Settings.gridInterfaceBackColor = Color.FromArgb(240, 240, 240)
        My.Settings.gridInterfaceForeColor = Color.Black
        My.Settings.ladderInterfaceBackColor = Color.White
        My.Settings.ladderInterfaceForeColor = Color.Black

        ' The order matters: the settings are already written, so the swatches, MainForm and event
        ' listeners all read the new theme rather than the old one.
        setColors()
        MainForm.setBettingOptionsBackColor()
        RaiseEvent colorPrefsChanged()
    End Sub

    ''' <summary>
    ''' The betting-options colours are also applied directly to MainForm through
    ''' setBettingOptionsBackColor in both branches, on top of the event that every other listener
    ''' receives.
    ''' </summary>
    Private Sub Label8_Click(sender As Object, e As EventArgs) Handles Label8.Click
        Dim mouseE As MouseEventArgs = e
        If ColorDialog1.ShowDialog() = DialogResult.OK Then
            If mouseE.Button = Windows.Forms.MouseButtons.Left Then
                My.Settings.bettingOptionsBackColor = ColorDialog1.Color
                Label8.BackColor = ColorDialog1.Color
                MainForm.setBettingOptionsBackColor()
            Else
                My.Settings.bettingOptionsForeColor = ColorDialog1.Color
                Label8.ForeColor = ColorDialog1.Color
                MainForm.setBettingOptionsBackColor()
            End If
            RaiseEvent colorPrefsChanged()
        End If
    End Sub

    ''' <summary>
    ''' The in-running tab uses the left-click-back, other-click-fore rule and relies only on the
    ''' event to reach other windows.
    ''' </summary>
    Private Sub Label11_Click(sender As Object, e As EventArgs) Handles Label11.Click
        Dim mouseE As MouseEventArgs = e
        If ColorDialog1.ShowDialog() = DialogResult.OK Then
            If mouseE.Button = Windows.Forms.MouseButtons.Left Then
                My.Settings.inRunningTabBackColor = ColorDialog1.Color
                Label11.BackColor = ColorDialog1.Color
            Else
                My.Settings.inRunningTabForeColor = ColorDialog1.Color
                Label11.ForeColor = ColorDialog1.Color
            End If
            RaiseEvent colorPrefsChanged()
        End If
    End Sub

    ''' <summary>
    ''' The ladder price settings use the "Colour" spelling in their names. Both colours are stored
    ''' and then broadcast through the event only.
    ''' </summary>
    Private Sub LadderPrices_Click(sender As Object, e As EventArgs) Handles LadderPrices.Click
        Dim mouseE As MouseEventArgs = e
        If ColorDialog1.ShowDialog() = DialogResult.OK Then
            If mouseE.Button = Windows.Forms.MouseButtons.Left Then
                My.Settings.ladderPricesBackColour = ColorDialog1.Color
                LadderPrices.BackColor = ColorDialog1.Color
            Else
                My.Settings.ladderPricesForeColour = ColorDialog1.Color
                LadderPrices.ForeColor = ColorDialog1.Color
            End If
            RaiseEvent colorPrefsChanged()
        End If
    End Sub

    ''' <summary>
    ''' The grid line colour is a single colour, so the mouse button is not checked.
    ''' </summary>
    Private Sub LadderGridColor_Click(sender As Object, e As EventArgs) Handles LadderGridColor.Click
        If ColorDialog1.ShowDialog() = DialogResult.OK Then
            My.Settings.LadderGridColor = ColorDialog1.Color
            LadderGridColor.BackColor = ColorDialog1.Color
            RaiseEvent colorPrefsChanged()
        End If
    End Sub

    ''' <summary>
    ''' Both branches also call MainForm.setBettingOptionsBackColor, so MainForm updates immediately
    ''' and does not wait for the event.
    ''' </summary>
    Private Sub MainMenuColor_Click(sender As Object, e As EventArgs) Handles MainMenuColor.Click
        Dim mouseE As MouseEventArgs = e
        If ColorDialog1.ShowDialog() = DialogResult.OK Then
            If mouseE.Button = MouseButtons.Left Then
                My.Settings.mainMenuBackColor = ColorDialog1.Color
                MainMenuColor.BackColor = ColorDialog1.Color
                MainForm.setBettingOptionsBackColor()
            Else
                My.Settings.mainMenuForeColor = ColorDialog1.Color
                MainMenuColor.ForeColor = ColorDialog1.Color
                MainForm.setBettingOptionsBackColor()
            End If
            RaiseEvent colorPrefsChanged()
        End If
    End Sub

    ''' <summary>
    ''' Status bar colours follow the same back/fore split, with the same immediate MainForm refresh
    ''' before the event.
    ''' </summary>
    Private Sub StatusBarColor_Click(sender As Object, e As EventArgs) Handles StatusBarColor.Click
        Dim mouseE As MouseEventArgs = e
        If ColorDialog1.ShowDialog() = DialogResult.OK Then
            If mouseE.Button = MouseButtons.Left Then
                My.Settings.statusBarBackColor = ColorDialog1.Color
                StatusBarColor.BackColor = ColorDialog1.Color
                MainForm.setBettingOptionsBackColor()
            Else
                My.Settings.statusBarForeColor = ColorDialog1.Color
                StatusBarColor.ForeColor = ColorDialog1.Color
                MainForm.setBettingOptionsBackColor()
            End If
            RaiseEvent colorPrefsChanged()
        End If
    End Sub

    ''' <summary>
    ''' Quick-pick colours follow the same pattern as the main menu swatch.
    ''' </summary>
    Private Sub QuickPickColor_Click(sender As Object, e As EventArgs) Handles QuickPickColor.Click
        Dim mouseE As MouseEventArgs = e
        If ColorDialog1.ShowDialog() = DialogResult.OK Then
            If mouseE.Button = MouseButtons.Left Then
                My.Settings.quickPickBackColor = ColorDialog1.Color
                QuickPickColor.BackColor = ColorDialog1.Color
                MainForm.setBettingOptionsBackColor()
            Else
                My.Settings.quickPickForeColor = ColorDialog1.Color
                QuickPickColor.ForeColor = ColorDialog1.Color
                MainForm.setBettingOptionsBackColor()
            End If
            RaiseEvent colorPrefsChanged()
        End If
    End Sub

    ''' <summary>
    ''' Market tree colours follow the same pattern. Only the setting chosen by the mouse button
    ''' changes.
    ''' </summary>
    Private Sub MarketTreeColor_Click(sender As Object, e As EventArgs) Handles MarketTreeColor.Click
        Dim mouseE As MouseEventArgs = e
        If ColorDialog1.ShowDialog() = DialogResult.OK Then
            If mouseE.Button = MouseButtons.Left Then
                My.Settings.marketTreeBackColor = ColorDialog1.Color
                MarketTreeColor.BackColor = ColorDialog1.Color
                MainForm.setBettingOptionsBackColor()
            Else
                My.Settings.marketTreeForeColor = ColorDialog1.Color
                MarketTreeColor.ForeColor = ColorDialog1.Color
                MainForm.setBettingOptionsBackColor()
            End If
            RaiseEvent colorPrefsChanged()
        End If
    End Sub

    ''' <summary>
    ''' Bets manager colours follow the same pattern. The event is raised once per accepted pick,
    ''' after MainForm has been refreshed.
    ''' </summary>
    Private Sub BetsManagerColor_Click(sender As Object, e As EventArgs) Handles BetsManagerColor.Click
        Dim mouseE As MouseEventArgs = e
        If ColorDialog1.ShowDialog() = DialogResult.OK Then
            If mouseE.Button = MouseButtons.Left Then
                My.Settings.betsManagerBackColor = ColorDialog1.Color
                BetsManagerColor.BackColor = ColorDialog1.Color
                MainForm.setBettingOptionsBackColor()
            Else
                My.Settings.betsManagerForeColor = ColorDialog1.Color
                BetsManagerColor.ForeColor = ColorDialog1.Color
                MainForm.setBettingOptionsBackColor()
            End If
            RaiseEvent colorPrefsChanged()
        End If
    End Sub

    ''' <summary>
    ''' Grid interface colours follow the same pattern as the other two-colour swatches.
    ''' </summary>
    Private Sub GridInterfaceColor_Click(sender As Object, e As EventArgs) Handles GridInterfaceColor.Click
        Dim mouseE As MouseEventArgs = e
        If ColorDialog1.ShowDialog() = DialogResult.OK Then
            If mouseE.Button = MouseButtons.Left Then
                My.Settings.gridInterfaceBackColor = ColorDialog1.Color
                GridInterfaceColor.BackColor = ColorDialog1.Color
                MainForm.setBettingOptionsBackColor()
            Else
                My.Settings.gridInterfaceForeColor = ColorDialog1.Color
                GridInterfaceColor.ForeColor = ColorDialog1.Color
                MainForm.setBettingOptionsBackColor()
            End If
            RaiseEvent colorPrefsChanged()
        End If
    End Sub

    ''' <summary>
    ''' Ladder interface colours follow the same pattern. This is distinct from the ladder price and
    ''' ladder grid settings above.
    ''' </summary>
    Private Sub LadderInterfaceColor_Click(sender As Object, e As EventArgs) Handles LadderInterfaceColor.Click
        Dim mouseE As MouseEventArgs = e
        If ColorDialog1.ShowDialog() = DialogResult.OK Then
            If mouseE.Button = MouseButtons.Left Then
                My.Settings.ladderInterfaceBackColor = ColorDialog1.Color
                LadderInterfaceColor.BackColor = ColorDialog1.Color
                MainForm.setBettingOptionsBackColor()
            Else
                My.Settings.ladderInterfaceForeColor = ColorDialog1.Color
                LadderInterfaceColor.ForeColor = ColorDialog1.Color
                MainForm.setBettingOptionsBackColor()
            End If
            RaiseEvent colorPrefsChanged()
        End If
    End Sub

    ''' <summary>
    ''' Dark theme. It mirrors the light theme button setting by setting, with dark greys and white
    ''' text. As in the light theme, themeNo is fixed at 1, so the Case 1 values set the odds and
    ''' betting-options back colours.
    ''' </summary>
    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        Dim themeNo = 1
        Select Case themeNo
            Case 1
                My.Settings.backOddsColor = Color.FromArgb(100, 108, 128)
                My.Settings.layOddsColor = Color.FromArgb(128, 84, 114)
                My.Settings.bettingOptionsBackColor = Color.FromArgb(60, 60, 60)
            Case 2, 3
                My.Settings.backOddsColor = Color.FromArgb(253, 229, 185)
                My.Settings.layOddsColor = Color.FromArgb(233, 242, 225)
                My.Settings.bettingOptionsBackColor = Color.FromArgb(231, 150, 250)
        End Select
        ' The selection and in-running colours match the light theme exactly, so switching themes
        ' leaves those highlights unchanged.
        My.Settings.bettingOptionsForeColor = Color.White
        My.Settings.selecBackColor = Color.DarkBlue
        My.Settings.selecForeColor = Color.Yellow
        My.Settings.inRunningTabBackColor = Color.Green
        My.Settings.inRunningTabForeColor = Color.White
        My.Settings.LadderGridColor = Color.FromArgb(100, 100, 100)
        My.Settings.mainMenuBackColor = Color.FromArgb(60, 60, 60)
        My.Settings.mainMenuForeColor = Color.White
        My.Settings.statusBarBackColor = Color.FromArgb(80, 80, 80)
        My.Settings.statusBarForeColor = Color.White
        My.Settings.quickPickBackColor = Color.FromArgb(40, 40, 40)
        My.Settings.quickPickForeColor = Color.White
        My.Settings.marketTreeBackColor = Color.FromArgb(40, 40, 40)
        My.Settings.marketTreeForeColor = Color.White
        My.Settings.betsManagerBackColor = Color.FromArgb(40, 40, 40)
        My.Settings.betsManagerForeColor = Color.White
        My.Settings.gridInterfaceBackColor = Color.FromArgb(40, 40, 40)
        My.Settings.gridInterfaceForeColor = Color.White
        My.Settings.ladderInterfaceBackColor = Color.FromArgb(40, 40, 40)
        My.Settings.ladderInterfaceForeColor = Color.White

        ' The same resync order as the light theme: swatches first, then MainForm's betting
        ' options, then the broadcast.
        setColors()
        MainForm.setBettingOptionsBackColor()
        RaiseEvent colorPrefsChanged()
    End Sub
End Class
