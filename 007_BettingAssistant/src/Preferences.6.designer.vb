Partial Public Class Preferences
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponentPart3()
        '
        'MarketInPlayWAVPreviewButton
        '
        Me.MarketInPlayWAVPreviewButton.Size = New System.Drawing.Size(75, 23)
        Me.MarketInPlayWAVPreviewButton.TabIndex = 27
        Me.MarketInPlayWAVPreviewButton.Text = "Preview"
        '
        'MarketInPlayWAVBrowseButton
        '
        Me.MarketInPlayWAVBrowseButton.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MarketInPlayWAVBrowseButton.Location = New System.Drawing.Point(479, 89)
        Me.MarketInPlayWAVBrowseButton.Name = "MarketInPlayWAVBrowseButton"
        Me.MarketInPlayWAVBrowseButton.Size = New System.Drawing.Size(64, 23)
        Me.MarketInPlayWAVBrowseButton.TabIndex = 26
        Me.MarketInPlayWAVBrowseButton.Text = "Browse"
        '
        'MarketInPlayWAVTB
        '
        Me.MarketInPlayWAVTB.Location = New System.Drawing.Point(182, 91)
        Me.MarketInPlayWAVTB.Name = "MarketInPlayWAVTB"
        Me.MarketInPlayWAVTB.Size = New System.Drawing.Size(291, 20)
        Me.MarketInPlayWAVTB.TabIndex = 25
        '
        'Label76
        '
        Me.Label76.Location = New System.Drawing.Point(13, 94)
        Me.Label76.Name = "Label76"
        Me.Label76.Size = New System.Drawing.Size(101, 23)
        Me.Label76.TabIndex = 24
        Me.Label76.Text = "Market in play"
        '
        'SecondsFromEventStartUD
        '
        Me.SecondsFromEventStartUD.Location = New System.Drawing.Point(15, 127)
        Me.SecondsFromEventStartUD.Maximum = New Decimal(New Integer() {999, 0, 0, 0})
        Me.SecondsFromEventStartUD.Name = "SecondsFromEventStartUD"
        Me.SecondsFromEventStartUD.Size = New System.Drawing.Size(43, 20)
        Me.SecondsFromEventStartUD.TabIndex = 23
        Me.SecondsFromEventStartUD.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.SecondsFromEventStartUD.Value = New Decimal(New Integer() {30, 0, 0, 0})
        '
        'SoundAlertEnabledOnEachTabCB
        '
        Me.SoundAlertEnabledOnEachTabCB.AutoSize = True
        Me.SoundAlertEnabledOnEachTabCB.Location = New System.Drawing.Point(16, 270)
        Me.SoundAlertEnabledOnEachTabCB.Name = "SoundAlertEnabledOnEachTabCB"
        Me.SoundAlertEnabledOnEachTabCB.Size = New System.Drawing.Size(174, 17)
        Me.SoundAlertEnabledOnEachTabCB.TabIndex = 22
        Me.SoundAlertEnabledOnEachTabCB.Text = "Enabled on each tab by default"
        Me.SoundAlertEnabledOnEachTabCB.UseVisualStyleBackColor = True
        '
        'MatchedBetAlertEnabled
        '
        Me.MatchedBetAlertEnabled.AutoSize = True
        Me.MatchedBetAlertEnabled.Location = New System.Drawing.Point(629, 170)
        Me.MatchedBetAlertEnabled.Name = "MatchedBetAlertEnabled"
        Me.MatchedBetAlertEnabled.Size = New System.Drawing.Size(65, 17)
        Me.MatchedBetAlertEnabled.TabIndex = 21
        Me.MatchedBetAlertEnabled.Text = "Enabled"
        Me.MatchedBetAlertEnabled.UseVisualStyleBackColor = True
        '
        'Button8
        '
        Me.Button8.Location = New System.Drawing.Point(548, 166)
        Me.Button8.Name = "Button8"
        Me.Button8.Size = New System.Drawing.Size(75, 23)
        Me.Button8.TabIndex = 20
        Me.Button8.Text = "Preview"
        '
        'Button9
        '
        Me.Button9.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button9.Location = New System.Drawing.Point(478, 166)
        Me.Button9.Name = "Button9"
        Me.Button9.Size = New System.Drawing.Size(64, 23)
        Me.Button9.TabIndex = 19
        Me.Button9.Text = "Browse"
        '
        'MatchedBetAlertWAV
        '
        Me.MatchedBetAlertWAV.Location = New System.Drawing.Point(181, 168)
        Me.MatchedBetAlertWAV.Name = "MatchedBetAlertWAV"
        Me.MatchedBetAlertWAV.Size = New System.Drawing.Size(291, 20)
        Me.MatchedBetAlertWAV.TabIndex = 18
        '
        'Label49
        '
        Me.Label49.Location = New System.Drawing.Point(12, 168)
        Me.Label49.Name = "Label49"
        Me.Label49.Size = New System.Drawing.Size(146, 23)
        Me.Label49.TabIndex = 17
        Me.Label49.Text = "Matched bet alert"
        '
        'ThirtySecondSoundEnabled
        '
        Me.ThirtySecondSoundEnabled.AutoSize = True
        Me.ThirtySecondSoundEnabled.Location = New System.Drawing.Point(629, 131)
        Me.ThirtySecondSoundEnabled.Name = "ThirtySecondSoundEnabled"
        Me.ThirtySecondSoundEnabled.Size = New System.Drawing.Size(65, 17)
        Me.ThirtySecondSoundEnabled.TabIndex = 16
        Me.ThirtySecondSoundEnabled.Text = "Enabled"
        Me.ThirtySecondSoundEnabled.UseVisualStyleBackColor = True
        '
        'SuspendSoundEnabled
        '
        Me.SuspendSoundEnabled.AutoSize = True
        Me.SuspendSoundEnabled.Location = New System.Drawing.Point(630, 56)
        Me.SuspendSoundEnabled.Name = "SuspendSoundEnabled"
        Me.SuspendSoundEnabled.Size = New System.Drawing.Size(65, 17)
        Me.SuspendSoundEnabled.TabIndex = 15
        Me.SuspendSoundEnabled.Text = "Enabled"
        Me.SuspendSoundEnabled.UseVisualStyleBackColor = True
        '
        'Button6
        '
        Me.Button6.Location = New System.Drawing.Point(548, 127)
        Me.Button6.Name = "Button6"
        Me.Button6.Size = New System.Drawing.Size(75, 23)
        Me.Button6.TabIndex = 14
        Me.Button6.Text = "Preview"
        '
        'Button7
        '
        Me.Button7.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button7.Location = New System.Drawing.Point(478, 127)
        Me.Button7.Name = "Button7"
        Me.Button7.Size = New System.Drawing.Size(64, 23)
        Me.Button7.TabIndex = 13
        Me.Button7.Text = "Browse"
        '
        'eventStartWAV
        '
        Me.eventStartWAV.Location = New System.Drawing.Point(181, 129)
        Me.eventStartWAV.Name = "eventStartWAV"
        Me.eventStartWAV.Size = New System.Drawing.Size(291, 20)
        Me.eventStartWAV.TabIndex = 12
        '
        'Label17
        '
        Me.Label17.Location = New System.Drawing.Point(57, 132)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(146, 23)
        Me.Label17.TabIndex = 11
        Me.Label17.Text = "seconds from event start"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.Location = New System.Drawing.Point(13, 15)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(166, 13)
        Me.Label6.TabIndex = 10
        Me.Label6.Text = "Assign sound files to events"
        '
        'Button4
        '
        Me.Button4.Location = New System.Drawing.Point(549, 51)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(75, 23)
        Me.Button4.TabIndex = 9
        Me.Button4.Text = "Preview"
        '
        'Button1
        '
        Me.Button1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button1.Location = New System.Drawing.Point(479, 51)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(64, 23)
        Me.Button1.TabIndex = 8
        Me.Button1.Text = "Browse"
        '
        'suspendWAVfileInput
        '
        Me.suspendWAVfileInput.Location = New System.Drawing.Point(182, 53)
        Me.suspendWAVfileInput.Name = "suspendWAVfileInput"
        Me.suspendWAVfileInput.Size = New System.Drawing.Size(291, 20)
        Me.suspendWAVfileInput.TabIndex = 7
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(13, 56)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(101, 23)
        Me.Label1.TabIndex = 6
        Me.Label1.Text = "Market suspended"
        '
        'TabPage9
        '
        Me.TabPage9.Controls.Add(Me.EnableHttp2CB)
        Me.TabPage9.Controls.Add(Me.ButtonBordersBtn)
        Me.TabPage9.Controls.Add(Me.DPIAwareCB)
        Me.TabPage9.Controls.Add(Me.ScrollBarsWidth)
        Me.TabPage9.Controls.Add(Me.Label90)
        Me.TabPage9.Controls.Add(Me.MenuFontSizeTB)
        Me.TabPage9.Controls.Add(Me.Label89)
        Me.TabPage9.Controls.Add(Me.HiliteUnselectedTabsWhenSuspendedCB)
        Me.TabPage9.Controls.Add(Me.SingleInstanceCB)
        Me.TabPage9.Controls.Add(Me.GroupBox12)
        Me.TabPage9.Controls.Add(Me.AllowKeepBetsInPlayCB)
        Me.TabPage9.Controls.Add(Me.AutoLevelStopLossDefault)
        Me.TabPage9.Controls.Add(Me.AutoLevelTickOffsetDefault)
        Me.TabPage9.Controls.Add(Me.AutoSelectLadderOnTabSelect)
        Me.TabPage9.Controls.Add(Me.RecordCurrentOrdersCB)
        Me.TabPage9.Controls.Add(Me.DisplayRaceStatusCB)
        Me.TabPage9.Controls.Add(Me.NoRollUpCB)
        Me.TabPage9.Controls.Add(Me.Label60)
        Me.TabPage9.Controls.Add(Me.FullPricesStreamByDefaultCheckBox)
        Me.TabPage9.Controls.Add(Me.StreamOrdersCB)
        Me.TabPage9.Controls.Add(Me.StreamPricesCB)
        Me.TabPage9.Controls.Add(Me.PlaceOrderWaitMatch)
        Me.TabPage9.Controls.Add(Me.AllowUnmatchedSPInPlay)
        Me.TabPage9.Controls.Add(Me.WithdDrawalRepriceOptions)
        Me.TabPage9.Controls.Add(Me.ShowCrossMatchedPrices)
        Me.TabPage9.Controls.Add(Me.RollUpStakes)
        Me.TabPage9.Controls.Add(Me.RememberPlaceBetPosition)
        Me.TabPage9.Controls.Add(Me.hiliteUnselectedTabsOnBetMatch)
        Me.TabPage9.Controls.Add(Me.MyBetsDisplayedByDefault)
        Me.TabPage9.Controls.Add(Me.StakingMode)
        Me.TabPage9.Controls.Add(Me.Label46)
        Me.TabPage9.Controls.Add(Me.TitleBarSubInfo)
        Me.TabPage9.Controls.Add(Me.Label39)
        Me.TabPage9.Controls.Add(Me.Label40)
        Me.TabPage9.Controls.Add(Me.BalanceRefreshRate)
        Me.TabPage9.Controls.Add(Me.TickOffsetWaitMatch)
        Me.TabPage9.Controls.Add(Me.CalcTickPercOnDecimal)
        Me.TabPage9.Controls.Add(Me.CrossMatching)
        Me.TabPage9.Controls.Add(Me.Label35)
        Me.TabPage9.Controls.Add(Me.Label34)
        Me.TabPage9.Controls.Add(Me.TabWidth)
        Me.TabPage9.Controls.Add(Me.TwoLineTabTitle)
        Me.TabPage9.Controls.Add(Me.GroupBox5)
        Me.TabPage9.Controls.Add(Me.MarketInfoOnTab)
        Me.TabPage9.Controls.Add(Me.MarketTreeVisible)
        Me.TabPage9.Controls.Add(Me.MultiRowTabs)
        Me.TabPage9.Controls.Add(Me.GroupBox4)
        Me.TabPage9.Controls.Add(Me.BetsManagerVisible)
        Me.TabPage9.Controls.Add(Me.BettingOptionsVisible)
        Me.TabPage9.Controls.Add(Me.GroupBox3)
        Me.TabPage9.Controls.Add(Me.Label31)
        Me.TabPage9.Controls.Add(Me.ChartMaxHours)
        Me.TabPage9.Controls.Add(Me.Label30)
        Me.TabPage9.Controls.Add(Me.nettProfitLossCheckBox)
        Me.TabPage9.Controls.Add(Me.Label11)
        Me.TabPage9.Controls.Add(Me.Label10)
        Me.TabPage9.Controls.Add(Me.RefreshRate)
        Me.TabPage9.Controls.Add(Me.verifyBetsByDefaultCheckBox)
        Me.TabPage9.Location = New System.Drawing.Point(4, 22)
        Me.TabPage9.Name = "TabPage9"
        Me.TabPage9.Size = New System.Drawing.Size(947, 540)
        Me.TabPage9.TabIndex = 8
        Me.TabPage9.Text = "General"
        Me.TabPage9.UseVisualStyleBackColor = True
        '
        'ButtonBordersBtn
        '
        Me.ButtonBordersBtn.AutoSize = True
        Me.ButtonBordersBtn.Location = New System.Drawing.Point(192, 515)
        Me.ButtonBordersBtn.Name = "ButtonBordersBtn"
        Me.ButtonBordersBtn.Size = New System.Drawing.Size(96, 17)
        Me.ButtonBordersBtn.TabIndex = 117
        Me.ButtonBordersBtn.Text = "Button Borders"
        '
        'DPIAwareCB
        '
        Me.DPIAwareCB.AutoSize = True
        Me.DPIAwareCB.Location = New System.Drawing.Point(403, 490)
        Me.DPIAwareCB.Name = "DPIAwareCB"
        Me.DPIAwareCB.Size = New System.Drawing.Size(252, 17)
        Me.DPIAwareCB.TabIndex = 116
        Me.DPIAwareCB.Text = "DPI Aware (scale text on high resolution display)"
        Me.DPIAwareCB.UseVisualStyleBackColor = True
        '
        'ScrollBarsWidth
        '
        Me.ScrollBarsWidth.Location = New System.Drawing.Point(108, 512)
        Me.ScrollBarsWidth.Minimum = New Decimal(New Integer() {5, 0, 0, 0})
        Me.ScrollBarsWidth.Name = "ScrollBarsWidth"
        Me.ScrollBarsWidth.Size = New System.Drawing.Size(65, 20)
        Me.ScrollBarsWidth.TabIndex = 115
        Me.ScrollBarsWidth.Value = New Decimal(New Integer() {5, 0, 0, 0})
        '
        'Label90
        '
        Me.Label90.AutoSize = True
        Me.Label90.Location = New System.Drawing.Point(14, 516)
        Me.Label90.Name = "Label90"
        Me.Label90.Size = New System.Drawing.Size(88, 13)
        Me.Label90.TabIndex = 114
        Me.Label90.Text = "Scroll Bars Width"
        '
        'MenuFontSizeTB
        '
        Me.MenuFontSizeTB.Location = New System.Drawing.Point(93, 486)
        Me.MenuFontSizeTB.Name = "MenuFontSizeTB"
        Me.MenuFontSizeTB.Size = New System.Drawing.Size(262, 20)
        Me.MenuFontSizeTB.TabIndex = 113
        '
        'Label89
        '
        Me.Label89.AutoSize = True
        Me.Label89.Location = New System.Drawing.Point(13, 489)
        Me.Label89.Name = "Label89"
        Me.Label89.Size = New System.Drawing.Size(81, 13)
        Me.Label89.TabIndex = 112
        Me.Label89.Text = "Menu Font:Size"
        '
        'HiliteUnselectedTabsWhenSuspendedCB
        '
        Me.HiliteUnselectedTabsWhenSuspendedCB.AutoSize = True
        Me.HiliteUnselectedTabsWhenSuspendedCB.Location = New System.Drawing.Point(14, 442)
        Me.HiliteUnselectedTabsWhenSuspendedCB.Name = "HiliteUnselectedTabsWhenSuspendedCB"
        Me.HiliteUnselectedTabsWhenSuspendedCB.Size = New System.Drawing.Size(264, 17)
        Me.HiliteUnselectedTabsWhenSuspendedCB.TabIndex = 111
        Me.HiliteUnselectedTabsWhenSuspendedCB.Text = "Highlight unselected tabs when market suspended"
        Me.HiliteUnselectedTabsWhenSuspendedCB.UseVisualStyleBackColor = True
        '
        'SingleInstanceCB
        '
        Me.SingleInstanceCB.AutoSize = True
        Me.SingleInstanceCB.Location = New System.Drawing.Point(547, 210)
        Me.SingleInstanceCB.Name = "SingleInstanceCB"
        Me.SingleInstanceCB.Size = New System.Drawing.Size(152, 17)
        Me.SingleInstanceCB.TabIndex = 110
        Me.SingleInstanceCB.Text = "Single instance application"
        '
        'GroupBox12
        '
        Me.GroupBox12.Controls.Add(Me.TabsRightRB)
        Me.GroupBox12.Controls.Add(Me.TabsLeftRB)
        Me.GroupBox12.Controls.Add(Me.TabsBottomRB)
        Me.GroupBox12.Controls.Add(Me.TabsTopRB)
        Me.GroupBox12.Location = New System.Drawing.Point(723, 99)
        Me.GroupBox12.Name = "GroupBox12"
        Me.GroupBox12.Size = New System.Drawing.Size(153, 78)
        Me.GroupBox12.TabIndex = 109
        Me.GroupBox12.TabStop = False
        Me.GroupBox12.Text = "Tabs location"
        '
        'TabsRightRB
        '
        Me.TabsRightRB.AutoSize = True
        Me.TabsRightRB.Location = New System.Drawing.Point(72, 45)
        Me.TabsRightRB.Name = "TabsRightRB"
        Me.TabsRightRB.Size = New System.Drawing.Size(50, 17)
        Me.TabsRightRB.TabIndex = 3
        Me.TabsRightRB.TabStop = True
        Me.TabsRightRB.Text = "Right"
        Me.TabsRightRB.UseVisualStyleBackColor = True
        '
        'TabsLeftRB
        '
        Me.TabsLeftRB.AutoSize = True
        Me.TabsLeftRB.Location = New System.Drawing.Point(72, 22)
        Me.TabsLeftRB.Name = "TabsLeftRB"
        Me.TabsLeftRB.Size = New System.Drawing.Size(43, 17)
        Me.TabsLeftRB.TabIndex = 2
        Me.TabsLeftRB.TabStop = True
        Me.TabsLeftRB.Text = "Left"
        Me.TabsLeftRB.UseVisualStyleBackColor = True
        '
        'TabsBottomRB
        '
        Me.TabsBottomRB.AutoSize = True
        Me.TabsBottomRB.Location = New System.Drawing.Point(6, 45)
        Me.TabsBottomRB.Name = "TabsBottomRB"
        Me.TabsBottomRB.Size = New System.Drawing.Size(58, 17)
        Me.TabsBottomRB.TabIndex = 1
        Me.TabsBottomRB.TabStop = True
        Me.TabsBottomRB.Text = "Bottom"
        Me.TabsBottomRB.UseVisualStyleBackColor = True
        '
        'TabsTopRB
        '
        Me.TabsTopRB.AutoSize = True
        Me.TabsTopRB.Location = New System.Drawing.Point(6, 22)
        Me.TabsTopRB.Name = "TabsTopRB"
        Me.TabsTopRB.Size = New System.Drawing.Size(44, 17)
        Me.TabsTopRB.TabIndex = 0
        Me.TabsTopRB.TabStop = True
        Me.TabsTopRB.Text = "Top"
        Me.TabsTopRB.UseVisualStyleBackColor = True
        '
        'AllowKeepBetsInPlayCB
        '
        Me.AllowKeepBetsInPlayCB.AutoSize = True
        Me.AllowKeepBetsInPlayCB.Location = New System.Drawing.Point(547, 412)
        Me.AllowKeepBetsInPlayCB.Name = "AllowKeepBetsInPlayCB"
        Me.AllowKeepBetsInPlayCB.Size = New System.Drawing.Size(196, 17)
        Me.AllowKeepBetsInPlayCB.TabIndex = 108
        Me.AllowKeepBetsInPlayCB.Text = "Allow keep bets to be placed in play"
        Me.AllowKeepBetsInPlayCB.UseVisualStyleBackColor = True
        '
        'AutoLevelStopLossDefault
        '
        Me.AutoLevelStopLossDefault.AutoSize = True
        Me.AutoLevelStopLossDefault.Location = New System.Drawing.Point(305, 201)
        Me.AutoLevelStopLossDefault.Name = "AutoLevelStopLossDefault"
        Me.AutoLevelStopLossDefault.Size = New System.Drawing.Size(166, 17)
        Me.AutoLevelStopLossDefault.TabIndex = 107
        Me.AutoLevelStopLossDefault.Text = "Auto level stop loss by default"
        Me.AutoLevelStopLossDefault.UseVisualStyleBackColor = True
        '
        'AutoLevelTickOffsetDefault
        '
        Me.AutoLevelTickOffsetDefault.AutoSize = True
        Me.AutoLevelTickOffsetDefault.Location = New System.Drawing.Point(305, 183)
        Me.AutoLevelTickOffsetDefault.Name = "AutoLevelTickOffsetDefault"
        Me.AutoLevelTickOffsetDefault.Size = New System.Drawing.Size(171, 17)
        Me.AutoLevelTickOffsetDefault.TabIndex = 106
        Me.AutoLevelTickOffsetDefault.Text = "Auto level tick offset by default"
        Me.AutoLevelTickOffsetDefault.UseVisualStyleBackColor = True
        '
        'AutoSelectLadderOnTabSelect
        '
        Me.AutoSelectLadderOnTabSelect.Location = New System.Drawing.Point(421, 312)
        Me.AutoSelectLadderOnTabSelect.Name = "AutoSelectLadderOnTabSelect"
        Me.AutoSelectLadderOnTabSelect.Size = New System.Drawing.Size(105, 67)
        Me.AutoSelectLadderOnTabSelect.TabIndex = 105
        Me.AutoSelectLadderOnTabSelect.Text = "Auto select ladder on tab select (grid interface only)"
        '
        'RecordCurrentOrdersCB
        '
        Me.RecordCurrentOrdersCB.AutoSize = True
        Me.RecordCurrentOrdersCB.Location = New System.Drawing.Point(547, 267)
        Me.RecordCurrentOrdersCB.Name = "RecordCurrentOrdersCB"
        Me.RecordCurrentOrdersCB.Size = New System.Drawing.Size(189, 17)
        Me.RecordCurrentOrdersCB.TabIndex = 103
        Me.RecordCurrentOrdersCB.Text = "Record Current Orders (diagnostic)"
        '
        'DisplayRaceStatusCB
        '
        Me.DisplayRaceStatusCB.Location = New System.Drawing.Point(304, 419)
        Me.DisplayRaceStatusCB.Name = "DisplayRaceStatusCB"
        Me.DisplayRaceStatusCB.Size = New System.Drawing.Size(174, 43)
        Me.DisplayRaceStatusCB.TabIndex = 102
        Me.DisplayRaceStatusCB.Text = "Display Race Status and Going where available"
        '
        'NoRollUpCB
        '
        Me.NoRollUpCB.Location = New System.Drawing.Point(14, 201)
        Me.NoRollUpCB.Name = "NoRollUpCB"
        Me.NoRollUpCB.Size = New System.Drawing.Size(237, 34)
        Me.NoRollUpCB.TabIndex = 101
        Me.NoRollUpCB.Text = "Do not roll up stakes when streaming disabled (warning: even £0.01 will display)"
        Me.NoRollUpCB.UseVisualStyleBackColor = True
        '
        'Label60
        '
        Me.Label60.Location = New System.Drawing.Point(11, 159)
        Me.Label60.Name = "Label60"
        Me.Label60.Size = New System.Drawing.Size(120, 59)
        Me.Label60.TabIndex = 100
        Me.Label60.Text = "Roll up stake (does not apply to stream prices where 1 always applied)"
        '
        'FullPricesStreamByDefaultCheckBox
        '
        Me.FullPricesStreamByDefaultCheckBox.Location = New System.Drawing.Point(14, 73)
        Me.FullPricesStreamByDefaultCheckBox.Name = "FullPricesStreamByDefaultCheckBox"
        Me.FullPricesStreamByDefaultCheckBox.Size = New System.Drawing.Size(168, 33)
        Me.FullPricesStreamByDefaultCheckBox.TabIndex = 99
        Me.FullPricesStreamByDefaultCheckBox.Text = "Full prices stream by default"
        '
        'StreamOrdersCB
        '
        Me.StreamOrdersCB.AutoSize = True
        Me.StreamOrdersCB.Location = New System.Drawing.Point(304, 396)
        Me.StreamOrdersCB.Name = "StreamOrdersCB"
        Me.StreamOrdersCB.Size = New System.Drawing.Size(91, 17)
        Me.StreamOrdersCB.TabIndex = 98
        Me.StreamOrdersCB.Text = "Stream orders"
        '
        'StreamPricesCB
        '
        Me.StreamPricesCB.AutoSize = True
        Me.StreamPricesCB.Location = New System.Drawing.Point(304, 379)
        Me.StreamPricesCB.Name = "StreamPricesCB"
        Me.StreamPricesCB.Size = New System.Drawing.Size(90, 17)
        Me.StreamPricesCB.TabIndex = 97
        Me.StreamPricesCB.Text = "Stream prices"
        '
        'PlaceOrderWaitMatch
        '
        Me.PlaceOrderWaitMatch.AutoSize = True
        Me.PlaceOrderWaitMatch.Location = New System.Drawing.Point(547, 435)
        Me.PlaceOrderWaitMatch.Name = "PlaceOrderWaitMatch"
        Me.PlaceOrderWaitMatch.Size = New System.Drawing.Size(234, 17)
        Me.PlaceOrderWaitMatch.TabIndex = 96
        Me.PlaceOrderWaitMatch.Text = "Wait for match processing on bet placement"
        Me.PlaceOrderWaitMatch.UseVisualStyleBackColor = True
        '
        'AllowUnmatchedSPInPlay
        '
        Me.AllowUnmatchedSPInPlay.AutoSize = True
        Me.AllowUnmatchedSPInPlay.Location = New System.Drawing.Point(547, 389)
        Me.AllowUnmatchedSPInPlay.Name = "AllowUnmatchedSPInPlay"
        Me.AllowUnmatchedSPInPlay.Size = New System.Drawing.Size(236, 17)
        Me.AllowUnmatchedSPInPlay.TabIndex = 95
        Me.AllowUnmatchedSPInPlay.Text = "Allow unmatched SP portion to match in play"
        Me.AllowUnmatchedSPInPlay.UseVisualStyleBackColor = True
        '
        'WithdDrawalRepriceOptions
        '
        Me.WithdDrawalRepriceOptions.Controls.Add(Me.WithdrawalDontReprice)
        Me.WithdDrawalRepriceOptions.Controls.Add(Me.WithdrawalCancel)
        Me.WithdDrawalRepriceOptions.Controls.Add(Me.WithdrawalReprice)
        Me.WithdDrawalRepriceOptions.Location = New System.Drawing.Point(547, 293)
        Me.WithdDrawalRepriceOptions.Name = "WithdDrawalRepriceOptions"
        Me.WithdDrawalRepriceOptions.Size = New System.Drawing.Size(152, 90)
        Me.WithdDrawalRepriceOptions.TabIndex = 94
        Me.WithdDrawalRepriceOptions.TabStop = False
        Me.WithdDrawalRepriceOptions.Text = "Withdrawal Reprice Option"
        Me.WithdDrawalRepriceOptions.Visible = False
        '
        'WithdrawalDontReprice
        '
        Me.WithdrawalDontReprice.AutoSize = True
        Me.WithdrawalDontReprice.Location = New System.Drawing.Point(6, 64)
        Me.WithdrawalDontReprice.Name = "WithdrawalDontReprice"
        Me.WithdrawalDontReprice.Size = New System.Drawing.Size(90, 17)
        Me.WithdrawalDontReprice.TabIndex = 2
        Me.WithdrawalDontReprice.Text = "Don't Reprice"
        Me.WithdrawalDontReprice.UseVisualStyleBackColor = True
        '
        'WithdrawalCancel
        '
        Me.WithdrawalCancel.AutoSize = True
        Me.WithdrawalCancel.Location = New System.Drawing.Point(6, 39)
        Me.WithdrawalCancel.Name = "WithdrawalCancel"
        Me.WithdrawalCancel.Size = New System.Drawing.Size(58, 17)
        Me.WithdrawalCancel.TabIndex = 1
        Me.WithdrawalCancel.Text = "Cancel"
        Me.WithdrawalCancel.UseVisualStyleBackColor = True
        '
        'WithdrawalReprice
        '
        Me.WithdrawalReprice.AutoSize = True
        Me.WithdrawalReprice.Checked = True
        Me.WithdrawalReprice.Location = New System.Drawing.Point(6, 16)
        Me.WithdrawalReprice.Name = "WithdrawalReprice"
        Me.WithdrawalReprice.Size = New System.Drawing.Size(62, 17)
        Me.WithdrawalReprice.TabIndex = 0
        Me.WithdrawalReprice.TabStop = True
        Me.WithdrawalReprice.Text = "Reprice"
        Me.WithdrawalReprice.UseVisualStyleBackColor = True
        '
        'ShowCrossMatchedPrices
        '
        Me.ShowCrossMatchedPrices.AutoSize = True
        Me.ShowCrossMatchedPrices.Location = New System.Drawing.Point(14, 350)
        Me.ShowCrossMatchedPrices.Name = "ShowCrossMatchedPrices"
        Me.ShowCrossMatchedPrices.Size = New System.Drawing.Size(159, 17)
        Me.ShowCrossMatchedPrices.TabIndex = 93
        Me.ShowCrossMatchedPrices.Text = "Show Cross Matched Prices"
        Me.ShowCrossMatchedPrices.UseVisualStyleBackColor = True
        '
        'RollUpStakes
        '
        Me.RollUpStakes.Location = New System.Drawing.Point(139, 175)
        Me.RollUpStakes.Maximum = New Decimal(New Integer() {1000, 0, 0, 0})
        Me.RollUpStakes.Name = "RollUpStakes"
        Me.RollUpStakes.Size = New System.Drawing.Size(56, 20)
        Me.RollUpStakes.TabIndex = 91
        '
        'RememberPlaceBetPosition
        '
        Me.RememberPlaceBetPosition.AutoSize = True
        Me.RememberPlaceBetPosition.Location = New System.Drawing.Point(14, 463)
        Me.RememberPlaceBetPosition.Name = "RememberPlaceBetPosition"
        Me.RememberPlaceBetPosition.Size = New System.Drawing.Size(196, 17)
        Me.RememberPlaceBetPosition.TabIndex = 90
        Me.RememberPlaceBetPosition.Text = "Remember place bet popup position"
        Me.RememberPlaceBetPosition.UseVisualStyleBackColor = True
        '
        'hiliteUnselectedTabsOnBetMatch
        '
        Me.hiliteUnselectedTabsOnBetMatch.AutoSize = True
        Me.hiliteUnselectedTabsOnBetMatch.Location = New System.Drawing.Point(14, 419)
        Me.hiliteUnselectedTabsOnBetMatch.Name = "hiliteUnselectedTabsOnBetMatch"
        Me.hiliteUnselectedTabsOnBetMatch.Size = New System.Drawing.Size(241, 17)
        Me.hiliteUnselectedTabsOnBetMatch.TabIndex = 89
        Me.hiliteUnselectedTabsOnBetMatch.Text = "Highlight unselected tabs when bets matched"
        Me.hiliteUnselectedTabsOnBetMatch.UseVisualStyleBackColor = True
        '
        'MyBetsDisplayedByDefault
        '
        Me.MyBetsDisplayedByDefault.AutoSize = True
        Me.MyBetsDisplayedByDefault.Location = New System.Drawing.Point(305, 281)
        Me.MyBetsDisplayedByDefault.Name = "MyBetsDisplayedByDefault"
        Me.MyBetsDisplayedByDefault.Size = New System.Drawing.Size(145, 17)
        Me.MyBetsDisplayedByDefault.TabIndex = 88
        Me.MyBetsDisplayedByDefault.Text = "My Bets visible by default"
        Me.MyBetsDisplayedByDefault.UseVisualStyleBackColor = True
        '
        'StakingMode
        '
        Me.StakingMode.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.StakingMode.FormattingEnabled = True
        Me.StakingMode.Items.AddRange(New Object() {"Stake", "Liability", "Payout"})
        Me.StakingMode.Location = New System.Drawing.Point(408, 156)
        Me.StakingMode.Name = "StakingMode"
        Me.StakingMode.Size = New System.Drawing.Size(87, 21)
        Me.StakingMode.TabIndex = 87
        '
        'Label46
        '
        Me.Label46.AutoSize = True
        Me.Label46.Location = New System.Drawing.Point(302, 159)
        Me.Label46.Name = "Label46"
        Me.Label46.Size = New System.Drawing.Size(107, 13)
        Me.Label46.TabIndex = 86
        Me.Label46.Text = "Default staking mode"
        '
        'TitleBarSubInfo
        '
        Me.TitleBarSubInfo.AutoSize = True
        Me.TitleBarSubInfo.Location = New System.Drawing.Point(14, 396)
        Me.TitleBarSubInfo.Name = "TitleBarSubInfo"
        Me.TitleBarSubInfo.Size = New System.Drawing.Size(191, 17)
        Me.TitleBarSubInfo.TabIndex = 84
        Me.TitleBarSubInfo.Text = "Show subscription status in title bar"
        Me.TitleBarSubInfo.UseVisualStyleBackColor = True
        '
        'Label39
        '
        Me.Label39.Location = New System.Drawing.Point(206, 120)
        Me.Label39.Name = "Label39"
        Me.Label39.Size = New System.Drawing.Size(77, 32)
        Me.Label39.TabIndex = 83
        Me.Label39.Text = "seconds (0 to disable)"
        '
        'Label40
        '
        Me.Label40.Location = New System.Drawing.Point(11, 120)
        Me.Label40.Name = "Label40"
        Me.Label40.Size = New System.Drawing.Size(120, 23)
        Me.Label40.TabIndex = 82
        Me.Label40.Text = "Balance refresh rate"
        '
        'BalanceRefreshRate
        '
        Me.BalanceRefreshRate.Location = New System.Drawing.Point(139, 120)
        Me.BalanceRefreshRate.Maximum = New Decimal(New Integer() {1000, 0, 0, 0})
        Me.BalanceRefreshRate.Name = "BalanceRefreshRate"
        Me.BalanceRefreshRate.Size = New System.Drawing.Size(56, 20)
        Me.BalanceRefreshRate.TabIndex = 81
        '
        'TickOffsetWaitMatch
        '
        Me.TickOffsetWaitMatch.Location = New System.Drawing.Point(14, 312)
        Me.TickOffsetWaitMatch.Name = "TickOffsetWaitMatch"
        Me.TickOffsetWaitMatch.Size = New System.Drawing.Size(181, 32)
        Me.TickOffsetWaitMatch.TabIndex = 79
        Me.TickOffsetWaitMatch.Text = "Wait for full match before placing tick offset bet"
        '
        'CalcTickPercOnDecimal
        '
        Me.CalcTickPercOnDecimal.Location = New System.Drawing.Point(14, 275)
        Me.CalcTickPercOnDecimal.Name = "CalcTickPercOnDecimal"
        Me.CalcTickPercOnDecimal.Size = New System.Drawing.Size(240, 32)
        Me.CalcTickPercOnDecimal.TabIndex = 78
        '
        'CrossMatching
        '
        Me.CrossMatching.AutoSize = True
        Me.CrossMatching.Location = New System.Drawing.Point(14, 373)
        Me.CrossMatching.Name = "CrossMatching"
        Me.CrossMatching.Size = New System.Drawing.Size(269, 17)
        Me.CrossMatching.TabIndex = 77
        Me.CrossMatching.Text = "Apply cross matching formula in recognised markets"
        Me.CrossMatching.UseVisualStyleBackColor = True
        '
        'Label35
        '
        Me.Label35.AutoSize = True
        Me.Label35.Location = New System.Drawing.Point(656, 182)
        Me.Label35.Name = "Label35"
        Me.Label35.Size = New System.Drawing.Size(33, 13)
        Me.Label35.TabIndex = 76
        Me.Label35.Text = "pixels"
        '
        'Label34
        '
        Me.Label34.AutoSize = True
        Me.Label34.Location = New System.Drawing.Point(544, 182)
        Me.Label34.Name = "Label34"
        Me.Label34.Size = New System.Drawing.Size(54, 13)
        Me.Label34.TabIndex = 75
        Me.Label34.Text = "Tab width"
        '
        'TabWidth
        '
        Me.TabWidth.Location = New System.Drawing.Point(604, 180)
        Me.TabWidth.Maximum = New Decimal(New Integer() {1000, 0, 0, 0})
        Me.TabWidth.Minimum = New Decimal(New Integer() {100, 0, 0, 0})
        Me.TabWidth.Name = "TabWidth"
        Me.TabWidth.Size = New System.Drawing.Size(46, 20)
        Me.TabWidth.TabIndex = 74
        Me.TabWidth.Value = New Decimal(New Integer() {100, 0, 0, 0})
        '
        'TwoLineTabTitle
        '
        Me.TwoLineTabTitle.AutoSize = True
        Me.TwoLineTabTitle.Location = New System.Drawing.Point(547, 73)
        Me.TwoLineTabTitle.Name = "TwoLineTabTitle"
        Me.TwoLineTabTitle.Size = New System.Drawing.Size(103, 17)
        Me.TwoLineTabTitle.TabIndex = 73
        Me.TwoLineTabTitle.Text = "Two line tab title"
        Me.TwoLineTabTitle.UseVisualStyleBackColor = True
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.RightClickCloseTab)
        Me.GroupBox5.Controls.Add(Me.CloseButtonOnTab)
        Me.GroupBox5.Location = New System.Drawing.Point(547, 96)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(161, 78)
        Me.GroupBox5.TabIndex = 72
        Me.GroupBox5.TabStop = False
        Me.GroupBox5.Text = "Tab page close method"
        '
        'RightClickCloseTab
        '
        Me.RightClickCloseTab.AutoSize = True
        Me.RightClickCloseTab.Location = New System.Drawing.Point(6, 45)
        Me.RightClickCloseTab.Name = "RightClickCloseTab"
        Me.RightClickCloseTab.Size = New System.Drawing.Size(137, 17)
        Me.RightClickCloseTab.TabIndex = 1
        Me.RightClickCloseTab.TabStop = True
        Me.RightClickCloseTab.Text = "Right click on tab name"
        Me.RightClickCloseTab.UseVisualStyleBackColor = True
        '
        'CloseButtonOnTab
        '
        Me.CloseButtonOnTab.AutoSize = True
        Me.CloseButtonOnTab.Location = New System.Drawing.Point(6, 22)
        Me.CloseButtonOnTab.Name = "CloseButtonOnTab"
        Me.CloseButtonOnTab.Size = New System.Drawing.Size(146, 17)
        Me.CloseButtonOnTab.TabIndex = 0
        Me.CloseButtonOnTab.TabStop = True
        Me.CloseButtonOnTab.Text = "Close button on tab name"
        Me.CloseButtonOnTab.UseVisualStyleBackColor = True
        '
        'MarketInfoOnTab
        '
        Me.MarketInfoOnTab.AutoSize = True
        Me.MarketInfoOnTab.Location = New System.Drawing.Point(547, 48)
        Me.MarketInfoOnTab.Name = "MarketInfoOnTab"
        Me.MarketInfoOnTab.Size = New System.Drawing.Size(243, 17)
        Me.MarketInfoOnTab.TabIndex = 71
        Me.MarketInfoOnTab.Text = "Enable market information button on tab name"
        Me.MarketInfoOnTab.UseVisualStyleBackColor = True
        '
        'MarketTreeVisible
        '
        Me.MarketTreeVisible.AutoSize = True
        Me.MarketTreeVisible.Location = New System.Drawing.Point(305, 264)
        Me.MarketTreeVisible.Name = "MarketTreeVisible"
        Me.MarketTreeVisible.Size = New System.Drawing.Size(161, 17)
        Me.MarketTreeVisible.TabIndex = 69
        Me.MarketTreeVisible.Text = "Market tree visible by default"
        Me.MarketTreeVisible.UseVisualStyleBackColor = True
        '
        'MultiRowTabs
        '
        Me.MultiRowTabs.AutoSize = True
        Me.MultiRowTabs.Location = New System.Drawing.Point(547, 25)
        Me.MultiRowTabs.Name = "MultiRowTabs"
        Me.MultiRowTabs.Size = New System.Drawing.Size(161, 17)
        Me.MultiRowTabs.TabIndex = 68
        Me.MultiRowTabs.Text = "Display tabs on multiple rows"
        Me.MultiRowTabs.UseVisualStyleBackColor = True
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.KeepOffsetAtSP)
        Me.GroupBox4.Controls.Add(Me.KeepOffsetInPlay)
        Me.GroupBox4.Controls.Add(Me.CancelInPlay)
        Me.GroupBox4.Controls.Add(Me.SPInPlay)
        Me.GroupBox4.Controls.Add(Me.KeepInPlay)
        Me.GroupBox4.Location = New System.Drawing.Point(305, 17)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(190, 135)
        Me.GroupBox4.TabIndex = 66
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Default action if unmatched before turned in play"
        '
        'KeepOffsetAtSP
        '
        Me.KeepOffsetAtSP.AutoSize = True
        Me.KeepOffsetAtSP.Location = New System.Drawing.Point(6, 104)
        Me.KeepOffsetAtSP.Name = "KeepOffsetAtSP"
        Me.KeepOffsetAtSP.Size = New System.Drawing.Size(108, 17)
        Me.KeepOffsetAtSP.TabIndex = 4
        Me.KeepOffsetAtSP.Text = "Keep offset at SP"
        Me.KeepOffsetAtSP.UseVisualStyleBackColor = True
        '
        'KeepOffsetInPlay
        '
        Me.KeepOffsetInPlay.AutoSize = True
        Me.KeepOffsetInPlay.Location = New System.Drawing.Point(6, 86)
        Me.KeepOffsetInPlay.Name = "KeepOffsetInPlay"
        Me.KeepOffsetInPlay.Size = New System.Drawing.Size(112, 17)
        Me.KeepOffsetInPlay.TabIndex = 3
        Me.KeepOffsetInPlay.Text = "Keep offset in play"
        Me.KeepOffsetInPlay.UseVisualStyleBackColor = True
        '
        'CancelInPlay
        '
        Me.CancelInPlay.AutoSize = True
        Me.CancelInPlay.Checked = True
        Me.CancelInPlay.Location = New System.Drawing.Point(6, 32)
        Me.CancelInPlay.Name = "CancelInPlay"
        Me.CancelInPlay.Size = New System.Drawing.Size(58, 17)
        Me.CancelInPlay.TabIndex = 2
        Me.CancelInPlay.TabStop = True
        Me.CancelInPlay.Text = "Cancel"
        Me.CancelInPlay.UseVisualStyleBackColor = True
        '
        'SPInPlay
        '
        Me.SPInPlay.AutoSize = True
        Me.SPInPlay.Location = New System.Drawing.Point(6, 68)
        Me.SPInPlay.Name = "SPInPlay"
        Me.SPInPlay.Size = New System.Drawing.Size(91, 17)
        Me.SPInPlay.TabIndex = 1
        Me.SPInPlay.Text = "Convert to SP"
        Me.SPInPlay.UseVisualStyleBackColor = True
        '
        'KeepInPlay
        '
        Me.KeepInPlay.AutoSize = True
        Me.KeepInPlay.Location = New System.Drawing.Point(6, 50)
        Me.KeepInPlay.Name = "KeepInPlay"
        Me.KeepInPlay.Size = New System.Drawing.Size(83, 17)
        Me.KeepInPlay.TabIndex = 0
        Me.KeepInPlay.Text = "Keep in play"
        Me.KeepInPlay.UseVisualStyleBackColor = True
        '
        'BetsManagerVisible
        '
        Me.BetsManagerVisible.AutoSize = True
        Me.BetsManagerVisible.Location = New System.Drawing.Point(305, 247)
        Me.BetsManagerVisible.Name = "BetsManagerVisible"
        Me.BetsManagerVisible.Size = New System.Drawing.Size(172, 17)
        Me.BetsManagerVisible.TabIndex = 65
        Me.BetsManagerVisible.Text = "Bets manager visible by default"
        Me.BetsManagerVisible.UseVisualStyleBackColor = True
        '
        'BettingOptionsVisible
        '
        Me.BettingOptionsVisible.AutoSize = True
        Me.BettingOptionsVisible.Location = New System.Drawing.Point(305, 230)
        Me.BettingOptionsVisible.Name = "BettingOptionsVisible"
        Me.BettingOptionsVisible.Size = New System.Drawing.Size(177, 17)
        Me.BettingOptionsVisible.TabIndex = 64
        Me.BettingOptionsVisible.Text = "Betting options visible by default"
        Me.BettingOptionsVisible.UseVisualStyleBackColor = True
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.LadderIsDefault)
        Me.GroupBox3.Controls.Add(Me.GridIsDefault)
        Me.GroupBox3.Location = New System.Drawing.Point(305, 312)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(110, 61)
        Me.GroupBox3.TabIndex = 63
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Default interface"
        '
        'LadderIsDefault
        '
        Me.LadderIsDefault.AutoSize = True
        Me.LadderIsDefault.Location = New System.Drawing.Point(6, 39)
        Me.LadderIsDefault.Name = "LadderIsDefault"
        Me.LadderIsDefault.Size = New System.Drawing.Size(58, 17)
        Me.LadderIsDefault.TabIndex = 1
        Me.LadderIsDefault.Text = "Ladder"
        Me.LadderIsDefault.UseVisualStyleBackColor = True
        '
        'GridIsDefault
        '
        Me.GridIsDefault.AutoSize = True
        Me.GridIsDefault.Checked = True
        Me.GridIsDefault.Location = New System.Drawing.Point(6, 16)
        Me.GridIsDefault.Name = "GridIsDefault"
        Me.GridIsDefault.Size = New System.Drawing.Size(44, 17)
        Me.GridIsDefault.TabIndex = 0
        Me.GridIsDefault.TabStop = True
        Me.GridIsDefault.Text = "Grid"
        Me.GridIsDefault.UseVisualStyleBackColor = True
        '
        'Label31
        '
        Me.Label31.AutoSize = True
        Me.Label31.Location = New System.Drawing.Point(670, 243)
        Me.Label31.Name = "Label31"
        Me.Label31.Size = New System.Drawing.Size(105, 13)
        Me.Label31.TabIndex = 61
        Me.Label31.Text = "hours of chart history"
        '
        'ChartMaxHours
        '
        Me.ChartMaxHours.Location = New System.Drawing.Point(612, 241)
        Me.ChartMaxHours.Maximum = New Decimal(New Integer() {24, 0, 0, 0})
        Me.ChartMaxHours.Name = "ChartMaxHours"
        Me.ChartMaxHours.Size = New System.Drawing.Size(54, 20)
        Me.ChartMaxHours.TabIndex = 60
        Me.ChartMaxHours.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'Label30
        '
        Me.Label30.AutoSize = True
        Me.Label30.Location = New System.Drawing.Point(544, 243)
        Me.Label30.Name = "Label30"
        Me.Label30.Size = New System.Drawing.Size(69, 13)
        Me.Label30.TabIndex = 59
        Me.Label30.Text = "Record up to"
        '
        'nettProfitLossCheckBox
        '
        Me.nettProfitLossCheckBox.Location = New System.Drawing.Point(14, 243)
        Me.nettProfitLossCheckBox.Name = "nettProfitLossCheckBox"
        Me.nettProfitLossCheckBox.Size = New System.Drawing.Size(181, 32)
        Me.nettProfitLossCheckBox.TabIndex = 58
        Me.nettProfitLossCheckBox.Text = "Show P&&L net of commission"
        '
        'Label11
        '
        Me.Label11.Location = New System.Drawing.Point(203, 51)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(48, 23)
        Me.Label11.TabIndex = 57
        Me.Label11.Text = "seconds"
        '
        'Label10
        '
        Me.Label10.Location = New System.Drawing.Point(11, 51)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(120, 23)
        Me.Label10.TabIndex = 56
        Me.Label10.Text = "Default refresh rate"
        '
        'RefreshRate
        '
        Me.RefreshRate.DecimalPlaces = 1
        Me.RefreshRate.Increment = New Decimal(New Integer() {1, 0, 0, 65536})
        Me.RefreshRate.Location = New System.Drawing.Point(139, 51)
        Me.RefreshRate.Maximum = New Decimal(New Integer() {1000, 0, 0, 0})
        Me.RefreshRate.Minimum = New Decimal(New Integer() {2, 0, 0, 65536})
        Me.RefreshRate.Name = "RefreshRate"
        Me.RefreshRate.Size = New System.Drawing.Size(56, 20)
        Me.RefreshRate.TabIndex = 55
        Me.RefreshRate.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'verifyBetsByDefaultCheckBox
        '
        Me.verifyBetsByDefaultCheckBox.Location = New System.Drawing.Point(14, 9)
        Me.verifyBetsByDefaultCheckBox.Name = "verifyBetsByDefaultCheckBox"
        Me.verifyBetsByDefaultCheckBox.Size = New System.Drawing.Size(168, 33)
        Me.verifyBetsByDefaultCheckBox.TabIndex = 54
        Me.verifyBetsByDefaultCheckBox.Text = "Verify bets by default"
        '
        'TabPage10
        '
        Me.TabPage10.Controls.Add(Me.BetfairWebServer)
        Me.TabPage10.Controls.Add(Me.Label24)
        Me.TabPage10.Controls.Add(Me.PlaceBets_API)
        Me.TabPage10.Controls.Add(Me.ListBets_API)
        Me.TabPage10.Controls.Add(Me.Label21)
        Me.TabPage10.Controls.Add(Me.Label20)
        Me.TabPage10.Controls.Add(Me.Label18)
        Me.TabPage10.Controls.Add(Me.Prices_API)
        Me.TabPage10.Controls.Add(Me.Label19)
        Me.TabPage10.Location = New System.Drawing.Point(4, 22)
        Me.TabPage10.Name = "TabPage10"
        Me.TabPage10.Size = New System.Drawing.Size(947, 540)
        Me.TabPage10.TabIndex = 9
        Me.TabPage10.Text = "API"
        Me.TabPage10.UseVisualStyleBackColor = True
        '
        'BetfairWebServer
        '
        Me.BetfairWebServer.Location = New System.Drawing.Point(360, 44)
        Me.BetfairWebServer.Name = "BetfairWebServer"
        Me.BetfairWebServer.Size = New System.Drawing.Size(290, 20)
        Me.BetfairWebServer.TabIndex = 9
        '
        'Label24
        '
        Me.Label24.AutoSize = True
        Me.Label24.Location = New System.Drawing.Point(262, 50)
        Me.Label24.Name = "Label24"
        Me.Label24.Size = New System.Drawing.Size(92, 13)
        Me.Label24.TabIndex = 8
        Me.Label24.Text = "Betfair web server"
        '
        'PlaceBets_API
        '
        Me.PlaceBets_API.AutoSize = True
        Me.PlaceBets_API.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.PlaceBets_API.Location = New System.Drawing.Point(167, 113)
        Me.PlaceBets_API.Name = "PlaceBets_API"
        Me.PlaceBets_API.Size = New System.Drawing.Size(15, 14)
        Me.PlaceBets_API.TabIndex = 7
        Me.PlaceBets_API.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.PlaceBets_API.UseVisualStyleBackColor = True
        Me.PlaceBets_API.Visible = False
        '
        'ListBets_API
        '
        Me.ListBets_API.AutoSize = True
        Me.ListBets_API.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.ListBets_API.Location = New System.Drawing.Point(167, 80)
        Me.ListBets_API.Name = "ListBets_API"
        Me.ListBets_API.Size = New System.Drawing.Size(15, 14)
        Me.ListBets_API.TabIndex = 6
        Me.ListBets_API.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.ListBets_API.UseVisualStyleBackColor = True
        '
        'Label21
        '
        Me.Label21.AutoSize = True
        Me.Label21.Location = New System.Drawing.Point(81, 113)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(57, 13)
        Me.Label21.TabIndex = 5
        Me.Label21.Text = "Place bets"
        Me.Label21.Visible = False
        '
        'Label20
        '
        Me.Label20.AutoSize = True
        Me.Label20.Location = New System.Drawing.Point(81, 80)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(46, 13)
        Me.Label20.TabIndex = 4
        Me.Label20.Text = "List bets"
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.Location = New System.Drawing.Point(81, 51)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(36, 13)
        Me.Label18.TabIndex = 3
        Me.Label18.Text = "Prices"
        '
        'Prices_API
        '
        Me.Prices_API.AutoSize = True
        Me.Prices_API.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Prices_API.Location = New System.Drawing.Point(167, 51)
        Me.Prices_API.Name = "Prices_API"
        Me.Prices_API.Size = New System.Drawing.Size(15, 14)
        Me.Prices_API.TabIndex = 2
        Me.Prices_API.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.Prices_API.UseVisualStyleBackColor = True
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.Location = New System.Drawing.Point(152, 25)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(52, 13)
        Me.Label19.TabIndex = 1
        Me.Label19.Text = "Use API?"
        '
        'TabPage11
        '
        Me.TabPage11.Controls.Add(Me.GroupBox8)
        Me.TabPage11.Controls.Add(Me.GroupBox7)
        Me.TabPage11.Controls.Add(Me.GroupBox6)
        Me.TabPage11.Location = New System.Drawing.Point(4, 22)
        Me.TabPage11.Name = "TabPage11"
        Me.TabPage11.Size = New System.Drawing.Size(947, 540)
        Me.TabPage11.TabIndex = 10
        Me.TabPage11.Text = "Hot keys"
        Me.TabPage11.UseVisualStyleBackColor = True
        '
        'GroupBox8
        '
        Me.GroupBox8.BackColor = System.Drawing.Color.LightGray
        Me.GroupBox8.Controls.Add(Me.CtrlKeyOverridesVerifyBetsCB)
        Me.GroupBox8.Controls.Add(Me.ScreenRecordMainAndLadder)
        Me.GroupBox8.Controls.Add(Me.Label64)
        Me.GroupBox8.Controls.Add(Me.ScreenRecordingLimit)
        Me.GroupBox8.Controls.Add(Me.Label63)
        Me.GroupBox8.Controls.Add(Me.StartStopRecordingCB)
        Me.GroupBox8.Controls.Add(Me.F4TogglesCrossMatching)
        Me.GroupBox8.Controls.Add(Me.F3CancelsUnmatched)
        Me.GroupBox8.Controls.Add(Me.ToggleStopLoss)
        Me.GroupBox8.Controls.Add(Me.ToggleTickOffset)
        Me.GroupBox8.Location = New System.Drawing.Point(20, 20)
        Me.GroupBox8.Name = "GroupBox8"
        Me.GroupBox8.Size = New System.Drawing.Size(363, 200)
        Me.GroupBox8.TabIndex = 6
        Me.GroupBox8.TabStop = False
        Me.GroupBox8.Text = "Global"
        '
        'CtrlKeyOverridesVerifyBetsCB
        '
        Me.CtrlKeyOverridesVerifyBetsCB.AutoSize = True
        Me.CtrlKeyOverridesVerifyBetsCB.Location = New System.Drawing.Point(6, 178)
        Me.CtrlKeyOverridesVerifyBetsCB.Name = "CtrlKeyOverridesVerifyBetsCB"
        Me.CtrlKeyOverridesVerifyBetsCB.Size = New System.Drawing.Size(158, 17)
        Me.CtrlKeyOverridesVerifyBetsCB.TabIndex = 13
        Me.CtrlKeyOverridesVerifyBetsCB.Text = "Ctrl key overrides verify bets"
        Me.CtrlKeyOverridesVerifyBetsCB.UseVisualStyleBackColor = True
        '
        'ScreenRecordMainAndLadder
        '
        Me.ScreenRecordMainAndLadder.AutoSize = True
        Me.ScreenRecordMainAndLadder.Location = New System.Drawing.Point(25, 155)
        Me.ScreenRecordMainAndLadder.Name = "ScreenRecordMainAndLadder"
        Me.ScreenRecordMainAndLadder.Size = New System.Drawing.Size(282, 17)
        Me.ScreenRecordMainAndLadder.TabIndex = 12
        Me.ScreenRecordMainAndLadder.Text = "Record main window and ladder popup simultaneously"
        Me.ScreenRecordMainAndLadder.UseVisualStyleBackColor = True
        '
        'Label64
        '
        Me.Label64.AutoSize = True
        Me.Label64.Location = New System.Drawing.Point(167, 131)
        Me.Label64.Name = "Label64"
        Me.Label64.Size = New System.Drawing.Size(43, 13)
        Me.Label64.TabIndex = 11
        Me.Label64.Text = "minutes"
        '
        'ScreenRecordingLimit
        '
        Me.ScreenRecordingLimit.Location = New System.Drawing.Point(108, 129)
        Me.ScreenRecordingLimit.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.ScreenRecordingLimit.Name = "ScreenRecordingLimit"
        Me.ScreenRecordingLimit.Size = New System.Drawing.Size(55, 20)
        Me.ScreenRecordingLimit.TabIndex = 10
        Me.ScreenRecordingLimit.Value = New Decimal(New Integer() {10, 0, 0, 0})
        '
        'Label63
        '
        Me.Label63.AutoSize = True
        Me.Label63.Location = New System.Drawing.Point(23, 131)
        Me.Label63.Name = "Label63"
        Me.Label63.Size = New System.Drawing.Size(87, 13)
        Me.Label63.TabIndex = 9
        Me.Label63.Text = "Limit recording to"
        '
        'StartStopRecordingCB
        '
        Me.StartStopRecordingCB.AutoSize = True
        Me.StartStopRecordingCB.Location = New System.Drawing.Point(6, 111)
        Me.StartStopRecordingCB.Name = "StartStopRecordingCB"
        Me.StartStopRecordingCB.Size = New System.Drawing.Size(185, 17)
        Me.StartStopRecordingCB.TabIndex = 8
        Me.StartStopRecordingCB.Text = "R Starts/Stops Screen Recording"
        Me.StartStopRecordingCB.UseVisualStyleBackColor = True
        '
        'F4TogglesCrossMatching
        '
        Me.F4TogglesCrossMatching.AutoSize = True
        Me.F4TogglesCrossMatching.Location = New System.Drawing.Point(6, 42)
        Me.F4TogglesCrossMatching.Name = "F4TogglesCrossMatching"
        Me.F4TogglesCrossMatching.Size = New System.Drawing.Size(210, 17)
        Me.F4TogglesCrossMatching.TabIndex = 7
        Me.F4TogglesCrossMatching.Text = "F4 Toggles Cross Matching Calculation"
        Me.F4TogglesCrossMatching.UseVisualStyleBackColor = True
        '
        'F3CancelsUnmatched
        '
        Me.F3CancelsUnmatched.AutoSize = True
        Me.F3CancelsUnmatched.Location = New System.Drawing.Point(6, 19)
        Me.F3CancelsUnmatched.Name = "F3CancelsUnmatched"
        Me.F3CancelsUnmatched.Size = New System.Drawing.Size(157, 17)
        Me.F3CancelsUnmatched.TabIndex = 6
        Me.F3CancelsUnmatched.Text = "F3 cancels unmatched bets"
        Me.F3CancelsUnmatched.UseVisualStyleBackColor = True
        '
        'ToggleStopLoss
        '
        Me.ToggleStopLoss.AutoSize = True
        Me.ToggleStopLoss.Location = New System.Drawing.Point(6, 88)
        Me.ToggleStopLoss.Name = "ToggleStopLoss"
        Me.ToggleStopLoss.Size = New System.Drawing.Size(125, 17)
        Me.ToggleStopLoss.TabIndex = 5
        Me.ToggleStopLoss.Text = "F12 toggles stop loss"
        Me.ToggleStopLoss.UseVisualStyleBackColor = True
        '
        'ToggleTickOffset
        '
        Me.ToggleTickOffset.AutoSize = True
        Me.ToggleTickOffset.Location = New System.Drawing.Point(6, 65)
        Me.ToggleTickOffset.Name = "ToggleTickOffset"
        Me.ToggleTickOffset.Size = New System.Drawing.Size(130, 17)
        Me.ToggleTickOffset.TabIndex = 4
        Me.ToggleTickOffset.Text = "F11 toggles tick offset"
        Me.ToggleTickOffset.UseVisualStyleBackColor = True
        '
        'GroupBox7
        '
        Me.GroupBox7.BackColor = System.Drawing.Color.LightGray
        Me.GroupBox7.Controls.Add(Me.HideSelectionHotKeyCB)
        Me.GroupBox7.Controls.Add(Me.GridStakeHotKeysCB)
        Me.GroupBox7.Controls.Add(Me.GridAltKeyReversesOdds)
        Me.GroupBox7.Controls.Add(Me.GridDeleteKey)
        Me.GroupBox7.Controls.Add(Me.GridPageUpDownKeys)
        Me.GroupBox7.Controls.Add(Me.gridCancelLayBetsHotKeyEnabled)
        Me.GroupBox7.Controls.Add(Me.gridCancelBackBetsHotKeyEnabled)
        Me.GroupBox7.Controls.Add(Me.SpaceBarTogglesOverrideOdds)
        Me.GroupBox7.Location = New System.Drawing.Point(20, 244)
        Me.GroupBox7.Name = "GroupBox7"
        Me.GroupBox7.Size = New System.Drawing.Size(363, 200)
        Me.GroupBox7.TabIndex = 5
        Me.GroupBox7.TabStop = False
        Me.GroupBox7.Text = "Grid interface"
        '
        'HideSelectionHotKeyCB
        '
        Me.HideSelectionHotKeyCB.AutoSize = True
        Me.HideSelectionHotKeyCB.Location = New System.Drawing.Point(6, 180)
        Me.HideSelectionHotKeyCB.Name = "HideSelectionHotKeyCB"
        Me.HideSelectionHotKeyCB.Size = New System.Drawing.Size(173, 17)
        Me.HideSelectionHotKeyCB.TabIndex = 11
        Me.HideSelectionHotKeyCB.Text = "H hides selection when clicked"
        Me.HideSelectionHotKeyCB.UseVisualStyleBackColor = True
        '
        'GridStakeHotKeysCB
        '
        Me.GridStakeHotKeysCB.AutoSize = True
        Me.GridStakeHotKeysCB.Location = New System.Drawing.Point(6, 157)
        Me.GridStakeHotKeysCB.Name = "GridStakeHotKeysCB"
        Me.GridStakeHotKeysCB.Size = New System.Drawing.Size(272, 17)
        Me.GridStakeHotKeysCB.TabIndex = 10
        Me.GridStakeHotKeysCB.Text = "Q,W,E,A,S,D select stakes. (+Ctrl key for lay stakes)"
        Me.GridStakeHotKeysCB.UseVisualStyleBackColor = True
        '
        'GridAltKeyReversesOdds
        '
        Me.GridAltKeyReversesOdds.AutoSize = True
        Me.GridAltKeyReversesOdds.Location = New System.Drawing.Point(6, 134)
        Me.GridAltKeyReversesOdds.Name = "GridAltKeyReversesOdds"
        Me.GridAltKeyReversesOdds.Size = New System.Drawing.Size(127, 17)
        Me.GridAltKeyReversesOdds.TabIndex = 9
        Me.GridAltKeyReversesOdds.Text = "Alt key reverses odds"
        Me.GridAltKeyReversesOdds.UseVisualStyleBackColor = True
        '
        'GridDeleteKey
        '
        Me.GridDeleteKey.AutoSize = True
        Me.GridDeleteKey.Location = New System.Drawing.Point(6, 111)
        Me.GridDeleteKey.Name = "GridDeleteKey"
        Me.GridDeleteKey.Size = New System.Drawing.Size(225, 17)
        Me.GridDeleteKey.TabIndex = 8
        Me.GridDeleteKey.Text = "Delete key closes markets in coupon view"
        Me.GridDeleteKey.UseVisualStyleBackColor = True
        '
        'GridPageUpDownKeys
        '
        Me.GridPageUpDownKeys.AutoSize = True
        Me.GridPageUpDownKeys.Location = New System.Drawing.Point(6, 88)
        Me.GridPageUpDownKeys.Name = "GridPageUpDownKeys"
        Me.GridPageUpDownKeys.Size = New System.Drawing.Size(292, 17)
        Me.GridPageUpDownKeys.TabIndex = 7
        Me.GridPageUpDownKeys.Text = "Up/Pg Up && Down/Pg Down navigates coupon markets"
        Me.GridPageUpDownKeys.UseVisualStyleBackColor = True
        '
        'gridCancelLayBetsHotKeyEnabled
        '
        Me.gridCancelLayBetsHotKeyEnabled.AutoSize = True
        Me.gridCancelLayBetsHotKeyEnabled.Location = New System.Drawing.Point(6, 65)
        Me.gridCancelLayBetsHotKeyEnabled.Name = "gridCancelLayBetsHotKeyEnabled"
        Me.gridCancelLayBetsHotKeyEnabled.Size = New System.Drawing.Size(112, 17)
        Me.gridCancelLayBetsHotKeyEnabled.TabIndex = 6
        Me.gridCancelLayBetsHotKeyEnabled.Text = "X cancels lay bets"
        Me.gridCancelLayBetsHotKeyEnabled.UseVisualStyleBackColor = True
        '
        'gridCancelBackBetsHotKeyEnabled
        '
        Me.gridCancelBackBetsHotKeyEnabled.AutoSize = True
        Me.gridCancelBackBetsHotKeyEnabled.Location = New System.Drawing.Point(6, 42)
        Me.gridCancelBackBetsHotKeyEnabled.Name = "gridCancelBackBetsHotKeyEnabled"
        Me.gridCancelBackBetsHotKeyEnabled.Size = New System.Drawing.Size(123, 17)
        Me.gridCancelBackBetsHotKeyEnabled.TabIndex = 5
        Me.gridCancelBackBetsHotKeyEnabled.Text = "Z cancels back bets"
        Me.gridCancelBackBetsHotKeyEnabled.UseVisualStyleBackColor = True
        '
        'SpaceBarTogglesOverrideOdds
        '
        Me.SpaceBarTogglesOverrideOdds.AutoSize = True
        Me.SpaceBarTogglesOverrideOdds.Location = New System.Drawing.Point(6, 19)
        Me.SpaceBarTogglesOverrideOdds.Name = "SpaceBarTogglesOverrideOdds"
        Me.SpaceBarTogglesOverrideOdds.Size = New System.Drawing.Size(179, 17)
        Me.SpaceBarTogglesOverrideOdds.TabIndex = 1
        Me.SpaceBarTogglesOverrideOdds.Text = "Space bar toggles override odds"
        Me.SpaceBarTogglesOverrideOdds.UseVisualStyleBackColor = True
        '
        'GroupBox6
        '
        Me.GroupBox6.BackColor = System.Drawing.Color.LightGray
        Me.GroupBox6.Controls.Add(Me.SSortsLaddersCB)
        Me.GroupBox6.Controls.Add(Me.MCentresAllLaddersCheckBox)
        Me.GroupBox6.Controls.Add(Me.LadderStakeHotKeysEnabled)
        Me.GroupBox6.Controls.Add(Me.CClosesPosition)
        Me.GroupBox6.Controls.Add(Me.ZCancelsLayBets)
        Me.GroupBox6.Controls.Add(Me.XCancelsBackBets)
        Me.GroupBox6.Location = New System.Drawing.Point(504, 20)
        Me.GroupBox6.Name = "GroupBox6"
        Me.GroupBox6.Size = New System.Drawing.Size(363, 200)
        Me.GroupBox6.TabIndex = 4
        Me.GroupBox6.TabStop = False
        Me.GroupBox6.Text = "Ladder interface"
        '
        'SSortsLaddersCB
        '
        Me.SSortsLaddersCB.AutoSize = True
        Me.SSortsLaddersCB.Location = New System.Drawing.Point(6, 134)
        Me.SSortsLaddersCB.Name = "SSortsLaddersCB"
        Me.SSortsLaddersCB.Size = New System.Drawing.Size(165, 17)
        Me.SSortsLaddersCB.TabIndex = 8
        Me.SSortsLaddersCB.Text = "F Sorts ladders (favourite first)"
        Me.SSortsLaddersCB.UseVisualStyleBackColor = True
        '
        'MCentresAllLaddersCheckBox
        '
        Me.MCentresAllLaddersCheckBox.AutoSize = True
        Me.MCentresAllLaddersCheckBox.Location = New System.Drawing.Point(6, 111)
        Me.MCentresAllLaddersCheckBox.Name = "MCentresAllLaddersCheckBox"
        Me.MCentresAllLaddersCheckBox.Size = New System.Drawing.Size(123, 17)
        Me.MCentresAllLaddersCheckBox.TabIndex = 7
        Me.MCentresAllLaddersCheckBox.Text = "M centres all ladders"
        Me.MCentresAllLaddersCheckBox.UseVisualStyleBackColor = True
        '
        'LadderStakeHotKeysEnabled
        '
        Me.LadderStakeHotKeysEnabled.AutoSize = True
        Me.LadderStakeHotKeysEnabled.Location = New System.Drawing.Point(6, 88)
        Me.LadderStakeHotKeysEnabled.Name = "LadderStakeHotKeysEnabled"
        Me.LadderStakeHotKeysEnabled.Size = New System.Drawing.Size(154, 17)
        Me.LadderStakeHotKeysEnabled.TabIndex = 6
        Me.LadderStakeHotKeysEnabled.Text = "Q,W,E,A,S,D select stakes"
        Me.LadderStakeHotKeysEnabled.UseVisualStyleBackColor = True
        '
        'CClosesPosition
        '
        Me.CClosesPosition.AutoSize = True
        Me.CClosesPosition.Location = New System.Drawing.Point(6, 65)
        Me.CClosesPosition.Name = "CClosesPosition"
        Me.CClosesPosition.Size = New System.Drawing.Size(105, 17)
        Me.CClosesPosition.TabIndex = 5
        Me.CClosesPosition.Text = "C closes position"
        Me.CClosesPosition.UseVisualStyleBackColor = True
        '
        'ZCancelsLayBets
        '
        Me.ZCancelsLayBets.AutoSize = True
        Me.ZCancelsLayBets.Location = New System.Drawing.Point(6, 42)
        Me.ZCancelsLayBets.Name = "ZCancelsLayBets"
        Me.ZCancelsLayBets.Size = New System.Drawing.Size(112, 17)
        Me.ZCancelsLayBets.TabIndex = 4
        Me.ZCancelsLayBets.Text = "Z cancels lay bets"
        Me.ZCancelsLayBets.UseVisualStyleBackColor = True
        '
        'XCancelsBackBets
        '
        Me.XCancelsBackBets.AutoSize = True
        Me.XCancelsBackBets.Location = New System.Drawing.Point(6, 19)
        Me.XCancelsBackBets.Name = "XCancelsBackBets"
        Me.XCancelsBackBets.Size = New System.Drawing.Size(123, 17)
        Me.XCancelsBackBets.TabIndex = 3
        Me.XCancelsBackBets.Text = "X cancels back bets"
        Me.XCancelsBackBets.UseVisualStyleBackColor = True
        '
        'TabPage12
        '
        Me.TabPage12.Controls.Add(Me.GroupBox9)
        Me.TabPage12.Location = New System.Drawing.Point(4, 22)
        Me.TabPage12.Name = "TabPage12"
        Me.TabPage12.Size = New System.Drawing.Size(947, 540)
        Me.TabPage12.TabIndex = 11
        Me.TabPage12.Text = "Calculations"
        Me.TabPage12.UseVisualStyleBackColor = True
        '
        'GroupBox9
        '
        Me.GroupBox9.Controls.Add(Me.Label43)
        Me.GroupBox9.Controls.Add(Me.LayWomPerc3)
        Me.GroupBox9.Controls.Add(Me.LayWomPerc2)
        Me.GroupBox9.Controls.Add(Me.LayWomPerc1)
        Me.GroupBox9.Controls.Add(Me.BackWomPerc3)
        Me.GroupBox9.Controls.Add(Me.BackWomPerc2)
        Me.GroupBox9.Controls.Add(Me.BackWomPerc1)
        Me.GroupBox9.Controls.Add(Me.Label42)
        Me.GroupBox9.Controls.Add(Me.Label41)
        Me.GroupBox9.Location = New System.Drawing.Point(15, 17)
        Me.GroupBox9.Name = "GroupBox9"
        Me.GroupBox9.Size = New System.Drawing.Size(330, 147)
        Me.GroupBox9.TabIndex = 0
        Me.GroupBox9.TabStop = False
        Me.GroupBox9.Text = "Weight of Money"
        '
        'Label43
        '
        Me.Label43.AutoSize = True
        Me.Label43.Location = New System.Drawing.Point(17, 32)
        Me.Label43.Name = "Label43"
        Me.Label43.Size = New System.Drawing.Size(287, 13)
        Me.Label43.TabIndex = 8
        Me.Label43.Text = "Adjust stakes before calculation (100% means not adjusted)"
        '
        'LayWomPerc3
        '
        Me.LayWomPerc3.Location = New System.Drawing.Point(261, 106)
        Me.LayWomPerc3.Name = "LayWomPerc3"
        Me.LayWomPerc3.Size = New System.Drawing.Size(51, 20)
        Me.LayWomPerc3.TabIndex = 7
        Me.LayWomPerc3.Value = New Decimal(New Integer() {10, 0, 0, 0})
        '
        'LayWomPerc2
        '
        Me.LayWomPerc2.Location = New System.Drawing.Point(183, 106)
        Me.LayWomPerc2.Name = "LayWomPerc2"
        Me.LayWomPerc2.Size = New System.Drawing.Size(51, 20)
        Me.LayWomPerc2.TabIndex = 6
        Me.LayWomPerc2.Value = New Decimal(New Integer() {20, 0, 0, 0})
        '
        'LayWomPerc1
        '
        Me.LayWomPerc1.Location = New System.Drawing.Point(105, 106)
        Me.LayWomPerc1.Name = "LayWomPerc1"
        Me.LayWomPerc1.Size = New System.Drawing.Size(51, 20)
        Me.LayWomPerc1.TabIndex = 5
        Me.LayWomPerc1.Value = New Decimal(New Integer() {70, 0, 0, 0})
        '
        'BackWomPerc3
        '
        Me.BackWomPerc3.Location = New System.Drawing.Point(261, 70)

    End Sub

End Class
