Partial Class Preferences
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponentPart4()
        '
        'BackWomPerc3
        '
        Me.BackWomPerc3.Name = "BackWomPerc3"
        Me.BackWomPerc3.Size = New System.Drawing.Size(51, 20)
        Me.BackWomPerc3.TabIndex = 4
        Me.BackWomPerc3.Value = New Decimal(New Integer() {10, 0, 0, 0})
        '
        'BackWomPerc2
        '
        Me.BackWomPerc2.Location = New System.Drawing.Point(183, 70)
        Me.BackWomPerc2.Name = "BackWomPerc2"
        Me.BackWomPerc2.Size = New System.Drawing.Size(51, 20)
        Me.BackWomPerc2.TabIndex = 3
        Me.BackWomPerc2.Value = New Decimal(New Integer() {20, 0, 0, 0})
        '
        'BackWomPerc1
        '
        Me.BackWomPerc1.Location = New System.Drawing.Point(105, 70)
        Me.BackWomPerc1.Name = "BackWomPerc1"
        Me.BackWomPerc1.Size = New System.Drawing.Size(51, 20)
        Me.BackWomPerc1.TabIndex = 2
        Me.BackWomPerc1.Value = New Decimal(New Integer() {70, 0, 0, 0})
        '
        'Label42
        '
        Me.Label42.AutoSize = True
        Me.Label42.Location = New System.Drawing.Point(24, 108)
        Me.Label42.Name = "Label42"
        Me.Label42.Size = New System.Drawing.Size(71, 13)
        Me.Label42.TabIndex = 1
        Me.Label42.Text = "Lay Stakes %"
        '
        'Label41
        '
        Me.Label41.AutoSize = True
        Me.Label41.Location = New System.Drawing.Point(16, 72)
        Me.Label41.Name = "Label41"
        Me.Label41.Size = New System.Drawing.Size(79, 13)
        Me.Label41.TabIndex = 0
        Me.Label41.Text = "Back Stakes %"
        '
        'TabPage13
        '
        Me.TabPage13.Controls.Add(Me.Label68)
        Me.TabPage13.Controls.Add(Me.LiveVideoExternalChromeSize)
        Me.TabPage13.Controls.Add(Me.Label67)
        Me.TabPage13.Controls.Add(Me.LiveVideoScrollBarsCB)
        Me.TabPage13.Controls.Add(Me.Label66)
        Me.TabPage13.Controls.Add(Me.ExternalBrowserOnTopCB)
        Me.TabPage13.Controls.Add(Me.GroupBox11)
        Me.TabPage13.Location = New System.Drawing.Point(4, 22)
        Me.TabPage13.Name = "TabPage13"
        Me.TabPage13.Size = New System.Drawing.Size(947, 540)
        Me.TabPage13.TabIndex = 12
        Me.TabPage13.Text = "Live Video"
        Me.TabPage13.UseVisualStyleBackColor = True
        '
        'Label68
        '
        Me.Label68.AutoSize = True
        Me.Label68.Location = New System.Drawing.Point(222, 275)
        Me.Label68.Name = "Label68"
        Me.Label68.Size = New System.Drawing.Size(15, 13)
        Me.Label68.TabIndex = 108
        Me.Label68.Text = "%"
        '
        'LiveVideoExternalChromeSize
        '
        Me.LiveVideoExternalChromeSize.Location = New System.Drawing.Point(170, 271)
        Me.LiveVideoExternalChromeSize.Maximum = New Decimal(New Integer() {1000, 0, 0, 0})
        Me.LiveVideoExternalChromeSize.Minimum = New Decimal(New Integer() {20, 0, 0, 0})
        Me.LiveVideoExternalChromeSize.Name = "LiveVideoExternalChromeSize"
        Me.LiveVideoExternalChromeSize.Size = New System.Drawing.Size(49, 20)
        Me.LiveVideoExternalChromeSize.TabIndex = 107
        Me.LiveVideoExternalChromeSize.Value = New Decimal(New Integer() {100, 0, 0, 0})
        '
        'Label67
        '
        Me.Label67.AutoSize = True
        Me.Label67.Location = New System.Drawing.Point(19, 273)
        Me.Label67.Name = "Label67"
        Me.Label67.Size = New System.Drawing.Size(145, 13)
        Me.Label67.TabIndex = 106
        Me.Label67.Text = "External Chrome browser size"
        '
        'LiveVideoScrollBarsCB
        '
        Me.LiveVideoScrollBarsCB.AutoSize = True
        Me.LiveVideoScrollBarsCB.Location = New System.Drawing.Point(22, 178)
        Me.LiveVideoScrollBarsCB.Name = "LiveVideoScrollBarsCB"
        Me.LiveVideoScrollBarsCB.Size = New System.Drawing.Size(197, 17)
        Me.LiveVideoScrollBarsCB.TabIndex = 105
        Me.LiveVideoScrollBarsCB.Text = "Enable scroll bars on built in browser"
        Me.LiveVideoScrollBarsCB.UseVisualStyleBackColor = True
        '
        'Label66
        '
        Me.Label66.AutoSize = True
        Me.Label66.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label66.ForeColor = System.Drawing.Color.RoyalBlue
        Me.Label66.Location = New System.Drawing.Point(196, 85)
        Me.Label66.Name = "Label66"
        Me.Label66.Size = New System.Drawing.Size(661, 16)
        Me.Label66.TabIndex = 2
        Me.Label66.Text = "You need to be logged into Betfair in Google Chrome for the external browser opti" &
    "on to function."
        '
        'ExternalBrowserOnTopCB
        '
        Me.ExternalBrowserOnTopCB.AutoSize = True
        Me.ExternalBrowserOnTopCB.Location = New System.Drawing.Point(22, 228)
        Me.ExternalBrowserOnTopCB.Name = "ExternalBrowserOnTopCB"
        Me.ExternalBrowserOnTopCB.Size = New System.Drawing.Size(180, 17)
        Me.ExternalBrowserOnTopCB.TabIndex = 1
        Me.ExternalBrowserOnTopCB.Text = "External Browser Always On Top"
        Me.ExternalBrowserOnTopCB.UseVisualStyleBackColor = True
        '
        'GroupBox11
        '
        Me.GroupBox11.Controls.Add(Me.BuiltInBrowserExternalRB)
        Me.GroupBox11.Controls.Add(Me.ExternalBrowserRB)
        Me.GroupBox11.Controls.Add(Me.BuiltInBrowserRB)
        Me.GroupBox11.Location = New System.Drawing.Point(22, 16)
        Me.GroupBox11.Name = "GroupBox11"
        Me.GroupBox11.Size = New System.Drawing.Size(168, 97)
        Me.GroupBox11.TabIndex = 0
        Me.GroupBox11.TabStop = False
        Me.GroupBox11.Text = "Web Browser"
        '
        'BuiltInBrowserExternalRB
        '
        Me.BuiltInBrowserExternalRB.AutoSize = True
        Me.BuiltInBrowserExternalRB.Location = New System.Drawing.Point(6, 44)
        Me.BuiltInBrowserExternalRB.Name = "BuiltInBrowserExternalRB"
        Me.BuiltInBrowserExternalRB.Size = New System.Drawing.Size(157, 17)
        Me.BuiltInBrowserExternalRB.TabIndex = 2
        Me.BuiltInBrowserExternalRB.TabStop = True
        Me.BuiltInBrowserExternalRB.Text = "Built In (external application)"
        Me.BuiltInBrowserExternalRB.UseVisualStyleBackColor = True
        '
        'ExternalBrowserRB
        '
        Me.ExternalBrowserRB.AutoSize = True
        Me.ExternalBrowserRB.Location = New System.Drawing.Point(6, 69)
        Me.ExternalBrowserRB.Name = "ExternalBrowserRB"
        Me.ExternalBrowserRB.Size = New System.Drawing.Size(143, 17)
        Me.ExternalBrowserRB.TabIndex = 1
        Me.ExternalBrowserRB.TabStop = True
        Me.ExternalBrowserRB.Text = "External Chrome Browser"
        Me.ExternalBrowserRB.UseVisualStyleBackColor = True
        '
        'BuiltInBrowserRB
        '
        Me.BuiltInBrowserRB.AutoSize = True
        Me.BuiltInBrowserRB.Location = New System.Drawing.Point(6, 19)
        Me.BuiltInBrowserRB.Name = "BuiltInBrowserRB"
        Me.BuiltInBrowserRB.Size = New System.Drawing.Size(57, 17)
        Me.BuiltInBrowserRB.TabIndex = 0
        Me.BuiltInBrowserRB.TabStop = True
        Me.BuiltInBrowserRB.Text = "Built In"
        Me.BuiltInBrowserRB.UseVisualStyleBackColor = True
        '
        'TabPage14
        '
        Me.TabPage14.Controls.Add(Me.HistoricStartTimeType)
        Me.TabPage14.Controls.Add(Me.Label75)
        Me.TabPage14.Controls.Add(Me.IndicateCloseTimeLabel)
        Me.TabPage14.Controls.Add(Me.IndicateInPlayTimeLabel)
        Me.TabPage14.Controls.Add(Me.IndicateStartTimeLabel)
        Me.TabPage14.Controls.Add(Me.IndicateHistoricCloseTimeCB)
        Me.TabPage14.Controls.Add(Me.IndicateHistoricInPlayTimeCB)
        Me.TabPage14.Controls.Add(Me.IndicateHistoricStartTimeCB)
        Me.TabPage14.Controls.Add(Me.HistoricAutoAdvanceBefore)
        Me.TabPage14.Controls.Add(Me.HistoricAutoAdvanceAfter)
        Me.TabPage14.Controls.Add(Me.Label74)
        Me.TabPage14.Controls.Add(Me.Label73)
        Me.TabPage14.Controls.Add(Me.HistoricAfterClosedMinutes)
        Me.TabPage14.Controls.Add(Me.Label72)
        Me.TabPage14.Controls.Add(Me.HistoricUseMarketRefreshRateCB)
        Me.TabPage14.Controls.Add(Me.IncludeHistoricTradedVolumeCB)
        Me.TabPage14.Controls.Add(Me.CompressHistoricDataCB)
        Me.TabPage14.Controls.Add(Me.HistoricAccountBalanceTB)
        Me.TabPage14.Controls.Add(Me.Label71)
        Me.TabPage14.Controls.Add(Me.Label70)
        Me.TabPage14.Controls.Add(Me.HistoricDataAmountCB)
        Me.TabPage14.Controls.Add(Me.Label69)
        Me.TabPage14.Location = New System.Drawing.Point(4, 22)
        Me.TabPage14.Name = "TabPage14"
        Me.TabPage14.Size = New System.Drawing.Size(947, 540)
        Me.TabPage14.TabIndex = 13
        Me.TabPage14.Text = "Historical Data"
        Me.TabPage14.UseVisualStyleBackColor = True
        '
        'HistoricStartTimeType
        '
        Me.HistoricStartTimeType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.HistoricStartTimeType.FormattingEnabled = True
        Me.HistoricStartTimeType.Items.AddRange(New Object() {"actual start", "scheduled start time"})
        Me.HistoricStartTimeType.Location = New System.Drawing.Point(230, 17)
        Me.HistoricStartTimeType.Name = "HistoricStartTimeType"
        Me.HistoricStartTimeType.Size = New System.Drawing.Size(176, 21)
        Me.HistoricStartTimeType.TabIndex = 22
        '
        'Label75
        '
        Me.Label75.AutoSize = True
        Me.Label75.Location = New System.Drawing.Point(187, 20)
        Me.Label75.Name = "Label75"
        Me.Label75.Size = New System.Drawing.Size(37, 13)
        Me.Label75.TabIndex = 21
        Me.Label75.Text = "before"
        '
        'IndicateCloseTimeLabel
        '
        Me.IndicateCloseTimeLabel.BackColor = System.Drawing.Color.LightGray
        Me.IndicateCloseTimeLabel.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.IndicateCloseTimeLabel.Location = New System.Drawing.Point(694, 276)
        Me.IndicateCloseTimeLabel.Name = "IndicateCloseTimeLabel"
        Me.IndicateCloseTimeLabel.Size = New System.Drawing.Size(20, 23)
        Me.IndicateCloseTimeLabel.TabIndex = 20
        '
        'IndicateInPlayTimeLabel
        '
        Me.IndicateInPlayTimeLabel.BackColor = System.Drawing.Color.LightGray
        Me.IndicateInPlayTimeLabel.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.IndicateInPlayTimeLabel.Location = New System.Drawing.Point(448, 276)
        Me.IndicateInPlayTimeLabel.Name = "IndicateInPlayTimeLabel"
        Me.IndicateInPlayTimeLabel.Size = New System.Drawing.Size(20, 23)
        Me.IndicateInPlayTimeLabel.TabIndex = 19
        '
        'IndicateStartTimeLabel
        '
        Me.IndicateStartTimeLabel.BackColor = System.Drawing.Color.LightGray
        Me.IndicateStartTimeLabel.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.IndicateStartTimeLabel.Location = New System.Drawing.Point(190, 276)
        Me.IndicateStartTimeLabel.Name = "IndicateStartTimeLabel"
        Me.IndicateStartTimeLabel.Size = New System.Drawing.Size(20, 23)
        Me.IndicateStartTimeLabel.TabIndex = 18
        '
        'IndicateHistoricCloseTimeCB
        '
        Me.IndicateHistoricCloseTimeCB.AutoSize = True
        Me.IndicateHistoricCloseTimeCB.Location = New System.Drawing.Point(525, 276)
        Me.IndicateHistoricCloseTimeCB.Name = "IndicateHistoricCloseTimeCB"
        Me.IndicateHistoricCloseTimeCB.Size = New System.Drawing.Size(167, 17)
        Me.IndicateHistoricCloseTimeCB.TabIndex = 17
        Me.IndicateHistoricCloseTimeCB.Text = "Indicate close time on timeline"
        Me.IndicateHistoricCloseTimeCB.UseVisualStyleBackColor = True
        '
        'IndicateHistoricInPlayTimeCB
        '
        Me.IndicateHistoricInPlayTimeCB.AutoSize = True
        Me.IndicateHistoricInPlayTimeCB.Location = New System.Drawing.Point(270, 276)
        Me.IndicateHistoricInPlayTimeCB.Name = "IndicateHistoricInPlayTimeCB"
        Me.IndicateHistoricInPlayTimeCB.Size = New System.Drawing.Size(172, 17)
        Me.IndicateHistoricInPlayTimeCB.TabIndex = 16
        Me.IndicateHistoricInPlayTimeCB.Text = "Indicate in play time on timeline"
        Me.IndicateHistoricInPlayTimeCB.UseVisualStyleBackColor = True
        '
        'IndicateHistoricStartTimeCB
        '
        Me.IndicateHistoricStartTimeCB.AutoSize = True
        Me.IndicateHistoricStartTimeCB.Location = New System.Drawing.Point(22, 276)
        Me.IndicateHistoricStartTimeCB.Name = "IndicateHistoricStartTimeCB"
        Me.IndicateHistoricStartTimeCB.Size = New System.Drawing.Size(162, 17)
        Me.IndicateHistoricStartTimeCB.TabIndex = 15
        Me.IndicateHistoricStartTimeCB.Text = "Indicate start time on timeline"
        Me.IndicateHistoricStartTimeCB.UseVisualStyleBackColor = True
        '
        'HistoricAutoAdvanceBefore
        '
        Me.HistoricAutoAdvanceBefore.Location = New System.Drawing.Point(308, 403)
        Me.HistoricAutoAdvanceBefore.Maximum = New Decimal(New Integer() {1000, 0, 0, 0})
        Me.HistoricAutoAdvanceBefore.Name = "HistoricAutoAdvanceBefore"
        Me.HistoricAutoAdvanceBefore.Size = New System.Drawing.Size(54, 20)
        Me.HistoricAutoAdvanceBefore.TabIndex = 14
        '
        'HistoricAutoAdvanceAfter
        '
        Me.HistoricAutoAdvanceAfter.Location = New System.Drawing.Point(15, 403)
        Me.HistoricAutoAdvanceAfter.Maximum = New Decimal(New Integer() {1000, 0, 0, 0})
        Me.HistoricAutoAdvanceAfter.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.HistoricAutoAdvanceAfter.Name = "HistoricAutoAdvanceAfter"
        Me.HistoricAutoAdvanceAfter.Size = New System.Drawing.Size(54, 20)
        Me.HistoricAutoAdvanceAfter.TabIndex = 13
        Me.HistoricAutoAdvanceAfter.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'Label74
        '
        Me.Label74.AutoSize = True
        Me.Label74.Location = New System.Drawing.Point(368, 405)
        Me.Label74.Name = "Label74"
        Me.Label74.Size = New System.Drawing.Size(377, 13)
        Me.Label74.TabIndex = 12
        Me.Label74.Text = "minutes before next market start time (set to zero to disable auto advancement)"
        '
        'Label73
        '
        Me.Label73.AutoSize = True
        Me.Label73.Location = New System.Drawing.Point(75, 405)
        Me.Label73.Name = "Label73"
        Me.Label73.Size = New System.Drawing.Size(234, 13)
        Me.Label73.TabIndex = 11
        Me.Label73.Text = "minutes after market closed, advance timeline to"
        '
        'HistoricAfterClosedMinutes
        '
        Me.HistoricAfterClosedMinutes.Location = New System.Drawing.Point(315, 125)
        Me.HistoricAfterClosedMinutes.Maximum = New Decimal(New Integer() {1000, 0, 0, 0})
        Me.HistoricAfterClosedMinutes.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.HistoricAfterClosedMinutes.Name = "HistoricAfterClosedMinutes"
        Me.HistoricAfterClosedMinutes.Size = New System.Drawing.Size(54, 20)
        Me.HistoricAfterClosedMinutes.TabIndex = 10
        Me.HistoricAfterClosedMinutes.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'Label72
        '
        Me.Label72.AutoSize = True
        Me.Label72.Location = New System.Drawing.Point(19, 127)
        Me.Label72.Name = "Label72"
        Me.Label72.Size = New System.Drawing.Size(290, 13)
        Me.Label72.TabIndex = 9
        Me.Label72.Text = "Number of minutes to add to timeline after last market closed"
        '
        'HistoricUseMarketRefreshRateCB
        '
        Me.HistoricUseMarketRefreshRateCB.AutoSize = True
        Me.HistoricUseMarketRefreshRateCB.Location = New System.Drawing.Point(22, 244)
        Me.HistoricUseMarketRefreshRateCB.Name = "HistoricUseMarketRefreshRateCB"
        Me.HistoricUseMarketRefreshRateCB.Size = New System.Drawing.Size(272, 17)
        Me.HistoricUseMarketRefreshRateCB.TabIndex = 8
        Me.HistoricUseMarketRefreshRateCB.Text = "Use market refresh rate (rounded to nearest second)"
        Me.HistoricUseMarketRefreshRateCB.UseVisualStyleBackColor = True
        '
        'IncludeHistoricTradedVolumeCB
        '
        Me.IncludeHistoricTradedVolumeCB.AutoSize = True
        Me.IncludeHistoricTradedVolumeCB.Location = New System.Drawing.Point(22, 171)
        Me.IncludeHistoricTradedVolumeCB.Name = "IncludeHistoricTradedVolumeCB"
        Me.IncludeHistoricTradedVolumeCB.Size = New System.Drawing.Size(448, 17)
        Me.IncludeHistoricTradedVolumeCB.TabIndex = 7
        Me.IncludeHistoricTradedVolumeCB.Text = "Include traded volume (excluding will consume less memory and speed up market load" &
    "ing)"
        Me.IncludeHistoricTradedVolumeCB.UseVisualStyleBackColor = True
        '
        'CompressHistoricDataCB
        '
        Me.CompressHistoricDataCB.AutoSize = True
        Me.CompressHistoricDataCB.Location = New System.Drawing.Point(22, 206)
        Me.CompressHistoricDataCB.Name = "CompressHistoricDataCB"
        Me.CompressHistoricDataCB.Size = New System.Drawing.Size(336, 17)
        Me.CompressHistoricDataCB.TabIndex = 6
        Me.CompressHistoricDataCB.Text = "Compress data (markets will load into memory slower, but use less)"
        Me.CompressHistoricDataCB.UseVisualStyleBackColor = True
        '
        'HistoricAccountBalanceTB
        '
        Me.HistoricAccountBalanceTB.Location = New System.Drawing.Point(114, 75)
        Me.HistoricAccountBalanceTB.Name = "HistoricAccountBalanceTB"
        Me.HistoricAccountBalanceTB.Size = New System.Drawing.Size(100, 20)
        Me.HistoricAccountBalanceTB.TabIndex = 4
        '
        'Label71
        '
        Me.Label71.AutoSize = True
        Me.Label71.Location = New System.Drawing.Point(19, 78)
        Me.Label71.Name = "Label71"
        Me.Label71.Size = New System.Drawing.Size(89, 13)
        Me.Label71.TabIndex = 3
        Me.Label71.Text = "Account Balance"
        '
        'Label70
        '
        Me.Label70.AutoSize = True
        Me.Label70.Location = New System.Drawing.Point(412, 20)
        Me.Label70.Name = "Label70"
        Me.Label70.Size = New System.Drawing.Size(189, 13)
        Me.Label70.TabIndex = 2
        Me.Label70.Text = "of event (affects memory consumption)"
        '
        'HistoricDataAmountCB
        '
        Me.HistoricDataAmountCB.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.HistoricDataAmountCB.FormattingEnabled = True
        Me.HistoricDataAmountCB.Items.AddRange(New Object() {"1 minute", "30 minutes", "1 hour", "2 hours", "3 hours", "6 hours", "12 hours", "All data"})
        Me.HistoricDataAmountCB.Location = New System.Drawing.Point(56, 17)
        Me.HistoricDataAmountCB.Name = "HistoricDataAmountCB"
        Me.HistoricDataAmountCB.Size = New System.Drawing.Size(121, 21)
        Me.HistoricDataAmountCB.TabIndex = 1
        '
        'Label69
        '
        Me.Label69.AutoSize = True
        Me.Label69.Location = New System.Drawing.Point(19, 20)
        Me.Label69.Name = "Label69"
        Me.Label69.Size = New System.Drawing.Size(31, 13)
        Me.Label69.TabIndex = 0
        Me.Label69.Text = "Load"
        '
        'TabPage15
        '
        Me.TabPage15.Controls.Add(Me.tpdMapTypeGB)
        Me.TabPage15.Controls.Add(Me.ParsDiffColoursCB)
        Me.TabPage15.Controls.Add(Me.TPDHorseLength)
        Me.TabPage15.Controls.Add(Me.Label83)
        Me.TabPage15.Controls.Add(Me.KillExistingTPDCB)
        Me.TabPage15.Controls.Add(Me.PictureBox1)
        Me.TabPage15.Controls.Add(Me.Label82)
        Me.TabPage15.Controls.Add(Me.TPDExcelList)
        Me.TabPage15.Controls.Add(Me.TPDDisplayParLineCB)
        Me.TabPage15.Controls.Add(Me.TPDParsChartLocation)
        Me.TabPage15.Controls.Add(Me.TPDDisplayCourseParsChart)
        Me.TabPage15.Controls.Add(Me.TPDDiffColorEachHorseOnGridCB)
        Me.TabPage15.Controls.Add(Me.TPDIncludeParOnVelocityChartCB)
        Me.TabPage15.Controls.Add(Me.TPDDisplayVelocityChartCB)
        Me.TabPage15.Controls.Add(Me.GroupBox14)
        Me.TabPage15.Controls.Add(Me.TPDColorGroupBox)
        Me.TabPage15.Controls.Add(Me.TPDShowFurlongLinesCB)
        Me.TabPage15.Controls.Add(Me.TPDShowFinishLineCB)
        Me.TabPage15.Controls.Add(Me.TPDRotateHorsesCB)
        Me.TabPage15.Controls.Add(Me.AcceptTPDTermsCB)
        Me.TabPage15.Controls.Add(Me.TPDRightGapPX)
        Me.TabPage15.Controls.Add(Me.Label81)
        Me.TabPage15.Controls.Add(Me.TPDHorseLengthsOnGrid)
        Me.TabPage15.Controls.Add(Me.Label80)
        Me.TabPage15.Controls.Add(Me.TPDForcePriceUpdateCB)
        Me.TabPage15.Controls.Add(Me.tpdLayButtonCC)
        Me.TabPage15.Controls.Add(Me.tpdBackButtonCC)
        Me.TabPage15.Controls.Add(Me.Label79)
        Me.TabPage15.Controls.Add(Me.Label78)
        Me.TabPage15.Controls.Add(Me.TPDDisplayFurlongsOnMapCB)
        Me.TabPage15.Controls.Add(Me.TPDEstimatedCB)
        Me.TabPage15.Controls.Add(Me.TPDMapTopMostCB)
        Me.TabPage15.Controls.Add(Me.TPDProgressPosGroupBox)
        Me.TabPage15.Controls.Add(Me.TPDKeyTB)
        Me.TabPage15.Controls.Add(Me.Label77)
        Me.TabPage15.Location = New System.Drawing.Point(4, 22)
        Me.TabPage15.Name = "TabPage15"
        Me.TabPage15.Size = New System.Drawing.Size(947, 540)
        Me.TabPage15.TabIndex = 14
        Me.TabPage15.Text = "TPD"
        Me.TabPage15.UseVisualStyleBackColor = True
        '
        'tpdMapTypeGB
        '
        Me.tpdMapTypeGB.Controls.Add(Me.TPDOutLineRB)
        Me.tpdMapTypeGB.Controls.Add(Me.TPDSatelliteRB)
        Me.tpdMapTypeGB.Location = New System.Drawing.Point(22, 452)
        Me.tpdMapTypeGB.Name = "tpdMapTypeGB"
        Me.tpdMapTypeGB.Size = New System.Drawing.Size(200, 67)
        Me.tpdMapTypeGB.TabIndex = 38
        Me.tpdMapTypeGB.TabStop = False
        Me.tpdMapTypeGB.Text = "Map Type"
        '
        'TPDOutLineRB
        '
        Me.TPDOutLineRB.AutoSize = True
        Me.TPDOutLineRB.Location = New System.Drawing.Point(6, 42)
        Me.TPDOutLineRB.Name = "TPDOutLineRB"
        Me.TPDOutLineRB.Size = New System.Drawing.Size(58, 17)
        Me.TPDOutLineRB.TabIndex = 1
        Me.TPDOutLineRB.TabStop = True
        Me.TPDOutLineRB.Text = "Outline"
        Me.TPDOutLineRB.UseVisualStyleBackColor = True
        '
        'TPDSatelliteRB
        '
        Me.TPDSatelliteRB.AutoSize = True
        Me.TPDSatelliteRB.Location = New System.Drawing.Point(6, 19)
        Me.TPDSatelliteRB.Name = "TPDSatelliteRB"
        Me.TPDSatelliteRB.Size = New System.Drawing.Size(62, 17)
        Me.TPDSatelliteRB.TabIndex = 0
        Me.TPDSatelliteRB.TabStop = True
        Me.TPDSatelliteRB.Text = "Satellite"
        Me.TPDSatelliteRB.UseVisualStyleBackColor = True
        '
        'ParsDiffColoursCB
        '
        Me.ParsDiffColoursCB.AutoSize = True
        Me.ParsDiffColoursCB.Location = New System.Drawing.Point(326, 351)
        Me.ParsDiffColoursCB.Name = "ParsDiffColoursCB"
        Me.ParsDiffColoursCB.Size = New System.Drawing.Size(169, 17)
        Me.ParsDiffColoursCB.TabIndex = 37
        Me.ParsDiffColoursCB.Text = "Different colour for each horse"
        Me.ParsDiffColoursCB.UseVisualStyleBackColor = True
        Me.ParsDiffColoursCB.Visible = False
        '
        'TPDHorseLength
        '
        Me.TPDHorseLength.Location = New System.Drawing.Point(810, 315)
        Me.TPDHorseLength.Maximum = New Decimal(New Integer() {275, 0, 0, 0})
        Me.TPDHorseLength.Minimum = New Decimal(New Integer() {240, 0, 0, 0})
        Me.TPDHorseLength.Name = "TPDHorseLength"
        Me.TPDHorseLength.Size = New System.Drawing.Size(54, 20)
        Me.TPDHorseLength.TabIndex = 36
        Me.TPDHorseLength.Value = New Decimal(New Integer() {240, 0, 0, 0})
        '
        'Label83
        '
        Me.Label83.AutoSize = True
        Me.Label83.Location = New System.Drawing.Point(705, 317)
        Me.Label83.Name = "Label83"
        Me.Label83.Size = New System.Drawing.Size(92, 13)
        Me.Label83.TabIndex = 35
        Me.Label83.Text = "Horse length (CM)"
        '
        'KillExistingTPDCB
        '
        Me.KillExistingTPDCB.AutoSize = True
        Me.KillExistingTPDCB.Location = New System.Drawing.Point(25, 41)
        Me.KillExistingTPDCB.Name = "KillExistingTPDCB"
        Me.KillExistingTPDCB.Size = New System.Drawing.Size(233, 17)
        Me.KillExistingTPDCB.TabIndex = 34
        Me.KillExistingTPDCB.Text = "Kill existing market subscriptions on connect"
        Me.KillExistingTPDCB.UseVisualStyleBackColor = True
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = My.Resources.Resources.TPD_Logo
        Me.PictureBox1.Location = New System.Drawing.Point(834, 3)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(50, 50)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBox1.TabIndex = 33
        Me.PictureBox1.TabStop = False
        '
        'Label82
        '
        Me.Label82.AutoSize = True
        Me.Label82.Location = New System.Drawing.Point(618, 351)
        Me.Label82.Name = "Label82"
        Me.Label82.Size = New System.Drawing.Size(249, 13)
        Me.Label82.TabIndex = 32
        Me.Label82.Text = "Include columns below in Excel whenTPD included"
        '
        'TPDExcelList
        '
        Me.TPDExcelList.CheckOnClick = True
        Me.TPDExcelList.FormattingEnabled = True
        Me.TPDExcelList.Items.AddRange(New Object() {"Total distance (m)", "Distance to go (m)", "Running time (s)", "Leader distance (m)", "Metres back from leader", "Running order", "Speed", "Speed (course par)", "Smoothed velocity", "Speed of leader runner", "Speed of fastest runner", "Speed of slowest runner", "Stride frequency", "Stride frequency (course par)", "Progress", "Lng/Lat", "Lng/Lat (predicted in 1 second)", "Timestamp", "Timestamp ms", "Speed ranking", "Velocity fluctuation", "Velocity error", "Cadence error"})
        Me.TPDExcelList.Location = New System.Drawing.Point(621, 369)
        Me.TPDExcelList.Name = "TPDExcelList"
        Me.TPDExcelList.Size = New System.Drawing.Size(243, 64)
        Me.TPDExcelList.TabIndex = 31
        '
        'TPDDisplayParLineCB
        '
        Me.TPDDisplayParLineCB.AutoSize = True
        Me.TPDDisplayParLineCB.Location = New System.Drawing.Point(25, 374)
        Me.TPDDisplayParLineCB.Name = "TPDDisplayParLineCB"
        Me.TPDDisplayParLineCB.Size = New System.Drawing.Size(97, 17)
        Me.TPDDisplayParLineCB.TabIndex = 30
        Me.TPDDisplayParLineCB.Text = "Display par line"
        Me.TPDDisplayParLineCB.UseVisualStyleBackColor = True
        '
        'TPDParsChartLocation
        '
        Me.TPDParsChartLocation.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.TPDParsChartLocation.FormattingEnabled = True
        Me.TPDParsChartLocation.Items.AddRange(New Object() {"as separate window", "to right of map", "to left of map", "above map", "below map"})
        Me.TPDParsChartLocation.Location = New System.Drawing.Point(176, 351)
        Me.TPDParsChartLocation.Name = "TPDParsChartLocation"
        Me.TPDParsChartLocation.Size = New System.Drawing.Size(144, 21)
        Me.TPDParsChartLocation.TabIndex = 29
        Me.TPDParsChartLocation.Visible = False
        '
        'TPDDisplayCourseParsChart
        '
        Me.TPDDisplayCourseParsChart.AutoSize = True
        Me.TPDDisplayCourseParsChart.Location = New System.Drawing.Point(25, 351)
        Me.TPDDisplayCourseParsChart.Name = "TPDDisplayCourseParsChart"
        Me.TPDDisplayCourseParsChart.Size = New System.Drawing.Size(145, 17)
        Me.TPDDisplayCourseParsChart.TabIndex = 28
        Me.TPDDisplayCourseParsChart.Text = "Display course pars chart"
        Me.TPDDisplayCourseParsChart.UseVisualStyleBackColor = True
        '
        'TPDDiffColorEachHorseOnGridCB
        '
        Me.TPDDiffColorEachHorseOnGridCB.AutoSize = True
        Me.TPDDiffColorEachHorseOnGridCB.Location = New System.Drawing.Point(25, 328)
        Me.TPDDiffColorEachHorseOnGridCB.Name = "TPDDiffColorEachHorseOnGridCB"
        Me.TPDDiffColorEachHorseOnGridCB.Size = New System.Drawing.Size(204, 17)
        Me.TPDDiffColorEachHorseOnGridCB.TabIndex = 27
        Me.TPDDiffColorEachHorseOnGridCB.Text = "Different colour for each horse on grid"
        Me.TPDDiffColorEachHorseOnGridCB.UseVisualStyleBackColor = True
        '
        'TPDIncludeParOnVelocityChartCB
        '
        Me.TPDIncludeParOnVelocityChartCB.AutoSize = True
        Me.TPDIncludeParOnVelocityChartCB.Location = New System.Drawing.Point(240, 305)
        Me.TPDIncludeParOnVelocityChartCB.Name = "TPDIncludeParOnVelocityChartCB"
        Me.TPDIncludeParOnVelocityChartCB.Size = New System.Drawing.Size(160, 17)
        Me.TPDIncludeParOnVelocityChartCB.TabIndex = 26
        Me.TPDIncludeParOnVelocityChartCB.Text = "Include par velocity on chart"
        Me.TPDIncludeParOnVelocityChartCB.UseVisualStyleBackColor = True
        Me.TPDIncludeParOnVelocityChartCB.Visible = False
        '
        'TPDDisplayVelocityChartCB
        '
        Me.TPDDisplayVelocityChartCB.AutoSize = True
        Me.TPDDisplayVelocityChartCB.Location = New System.Drawing.Point(25, 305)
        Me.TPDDisplayVelocityChartCB.Name = "TPDDisplayVelocityChartCB"
        Me.TPDDisplayVelocityChartCB.Size = New System.Drawing.Size(201, 17)
        Me.TPDDisplayVelocityChartCB.TabIndex = 25
        Me.TPDDisplayVelocityChartCB.Text = "Display velocity chart on each runner"
        Me.TPDDisplayVelocityChartCB.UseVisualStyleBackColor = True
        '
        'GroupBox14
        '
        Me.GroupBox14.Controls.Add(Me.TPDApplyColorCE)
        Me.GroupBox14.Controls.Add(Me.TPDApplyColorVE)
        Me.GroupBox14.Controls.Add(Me.TPDApplyColorVF)
        Me.GroupBox14.Location = New System.Drawing.Point(615, 68)
        Me.GroupBox14.Name = "GroupBox14"
        Me.GroupBox14.Size = New System.Drawing.Size(249, 124)
        Me.GroupBox14.TabIndex = 24
        Me.GroupBox14.TabStop = False
        Me.GroupBox14.Text = "Apply colours to custom columns"
        '
        'TPDApplyColorCE
        '
        Me.TPDApplyColorCE.AutoSize = True
        Me.TPDApplyColorCE.Location = New System.Drawing.Point(6, 68)
        Me.TPDApplyColorCE.Name = "TPDApplyColorCE"
        Me.TPDApplyColorCE.Size = New System.Drawing.Size(94, 17)
        Me.TPDApplyColorCE.TabIndex = 2
        Me.TPDApplyColorCE.Text = "Cadence Error"
        Me.TPDApplyColorCE.UseVisualStyleBackColor = True
        '
        'TPDApplyColorVE
        '
        Me.TPDApplyColorVE.AutoSize = True
        Me.TPDApplyColorVE.Location = New System.Drawing.Point(6, 45)
        Me.TPDApplyColorVE.Name = "TPDApplyColorVE"
        Me.TPDApplyColorVE.Size = New System.Drawing.Size(88, 17)
        Me.TPDApplyColorVE.TabIndex = 1
        Me.TPDApplyColorVE.Text = "Velocity Error"
        Me.TPDApplyColorVE.UseVisualStyleBackColor = True
        '
        'TPDApplyColorVF
        '
        Me.TPDApplyColorVF.AutoSize = True
        Me.TPDApplyColorVF.Location = New System.Drawing.Point(6, 22)
        Me.TPDApplyColorVF.Name = "TPDApplyColorVF"
        Me.TPDApplyColorVF.Size = New System.Drawing.Size(118, 17)
        Me.TPDApplyColorVF.TabIndex = 0
        Me.TPDApplyColorVF.Text = "Velocity Fluctuation"
        Me.TPDApplyColorVF.UseVisualStyleBackColor = True
        '
        'TPDColorGroupBox
        '
        Me.TPDColorGroupBox.Controls.Add(Me.TPDBadColor)
        Me.TPDColorGroupBox.Controls.Add(Me.TPDNeutralColor)
        Me.TPDColorGroupBox.Controls.Add(Me.TPDGoodColor)
        Me.TPDColorGroupBox.Location = New System.Drawing.Point(463, 68)
        Me.TPDColorGroupBox.Name = "TPDColorGroupBox"
        Me.TPDColorGroupBox.Size = New System.Drawing.Size(126, 124)
        Me.TPDColorGroupBox.TabIndex = 23
        Me.TPDColorGroupBox.TabStop = False
        Me.TPDColorGroupBox.Text = "Colours"
        '
        'TPDBadColor
        '
        Me.TPDBadColor.BackColor = System.Drawing.Color.Red
        Me.TPDBadColor.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TPDBadColor.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TPDBadColor.Location = New System.Drawing.Point(13, 92)
        Me.TPDBadColor.Name = "TPDBadColor"
        Me.TPDBadColor.Size = New System.Drawing.Size(100, 23)
        Me.TPDBadColor.TabIndex = 2
        Me.TPDBadColor.Text = "Bad"
        Me.TPDBadColor.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'TPDNeutralColor
        '
        Me.TPDNeutralColor.BackColor = System.Drawing.Color.Orange
        Me.TPDNeutralColor.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TPDNeutralColor.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TPDNeutralColor.Location = New System.Drawing.Point(13, 54)
        Me.TPDNeutralColor.Name = "TPDNeutralColor"
        Me.TPDNeutralColor.Size = New System.Drawing.Size(100, 23)
        Me.TPDNeutralColor.TabIndex = 1
        Me.TPDNeutralColor.Text = "Neutral"
        Me.TPDNeutralColor.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'TPDGoodColor
        '
        Me.TPDGoodColor.BackColor = System.Drawing.Color.Chartreuse
        Me.TPDGoodColor.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TPDGoodColor.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TPDGoodColor.Location = New System.Drawing.Point(13, 16)
        Me.TPDGoodColor.Name = "TPDGoodColor"
        Me.TPDGoodColor.Size = New System.Drawing.Size(100, 23)
        Me.TPDGoodColor.TabIndex = 0
        Me.TPDGoodColor.Text = "Good"
        Me.TPDGoodColor.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'TPDShowFurlongLinesCB
        '
        Me.TPDShowFurlongLinesCB.AutoSize = True
        Me.TPDShowFurlongLinesCB.Location = New System.Drawing.Point(25, 282)
        Me.TPDShowFurlongLinesCB.Name = "TPDShowFurlongLinesCB"
        Me.TPDShowFurlongLinesCB.Size = New System.Drawing.Size(157, 17)
        Me.TPDShowFurlongLinesCB.TabIndex = 22
        Me.TPDShowFurlongLinesCB.Text = "Display furlong lines on map"
        Me.TPDShowFurlongLinesCB.UseVisualStyleBackColor = True
        '
        'TPDShowFinishLineCB
        '
        Me.TPDShowFinishLineCB.AutoSize = True
        Me.TPDShowFinishLineCB.Location = New System.Drawing.Point(25, 259)
        Me.TPDShowFinishLineCB.Name = "TPDShowFinishLineCB"
        Me.TPDShowFinishLineCB.Size = New System.Drawing.Size(144, 17)
        Me.TPDShowFinishLineCB.TabIndex = 21
        Me.TPDShowFinishLineCB.Text = "Display finish line on map"
        Me.TPDShowFinishLineCB.UseVisualStyleBackColor = True
        '
        'TPDRotateHorsesCB
        '
        Me.TPDRotateHorsesCB.AutoSize = True
        Me.TPDRotateHorsesCB.Location = New System.Drawing.Point(25, 236)
        Me.TPDRotateHorsesCB.Name = "TPDRotateHorsesCB"
        Me.TPDRotateHorsesCB.Size = New System.Drawing.Size(258, 17)
        Me.TPDRotateHorsesCB.TabIndex = 20
        Me.TPDRotateHorsesCB.Text = "Horse boxes face direction of lead runner on map"
        Me.TPDRotateHorsesCB.UseVisualStyleBackColor = True
        '
        'AcceptTPDTermsCB
        '
        Me.AcceptTPDTermsCB.AutoSize = True
        Me.AcceptTPDTermsCB.Location = New System.Drawing.Point(463, 18)
        Me.AcceptTPDTermsCB.Name = "AcceptTPDTermsCB"
        Me.AcceptTPDTermsCB.Size = New System.Drawing.Size(262, 17)
        Me.AcceptTPDTermsCB.TabIndex = 19
        Me.AcceptTPDTermsCB.Text = "I accept usage of third party data is at my own risk"
        Me.AcceptTPDTermsCB.UseVisualStyleBackColor = True
        '
        'TPDRightGapPX
        '
        Me.TPDRightGapPX.Location = New System.Drawing.Point(811, 259)
        Me.TPDRightGapPX.Name = "TPDRightGapPX"
        Me.TPDRightGapPX.Size = New System.Drawing.Size(54, 20)
        Me.TPDRightGapPX.TabIndex = 18
        '
        'Label81
        '
        Me.Label81.AutoSize = True
        Me.Label81.Location = New System.Drawing.Point(492, 260)
        Me.Label81.Name = "Label81"
        Me.Label81.Size = New System.Drawing.Size(305, 13)
        Me.Label81.TabIndex = 17
        Me.Label81.Text = "Gap between right of grid column and right of leading horse (px)"
        '
        'TPDHorseLengthsOnGrid
        '
        Me.TPDHorseLengthsOnGrid.Location = New System.Drawing.Point(810, 286)
        Me.TPDHorseLengthsOnGrid.Minimum = New Decimal(New Integer() {5, 0, 0, 0})
        Me.TPDHorseLengthsOnGrid.Name = "TPDHorseLengthsOnGrid"
        Me.TPDHorseLengthsOnGrid.Size = New System.Drawing.Size(54, 20)
        Me.TPDHorseLengthsOnGrid.TabIndex = 16
        Me.TPDHorseLengthsOnGrid.Value = New Decimal(New Integer() {18, 0, 0, 0})
        '
        'Label80
        '
        Me.Label80.AutoSize = True
        Me.Label80.Location = New System.Drawing.Point(640, 288)
        Me.Label80.Name = "Label80"
        Me.Label80.Size = New System.Drawing.Size(157, 13)
        Me.Label80.TabIndex = 15
        Me.Label80.Text = "Number of horse lengths on grid"
        '
        'TPDForcePriceUpdateCB
        '
        Me.TPDForcePriceUpdateCB.AutoSize = True
        Me.TPDForcePriceUpdateCB.Location = New System.Drawing.Point(25, 166)
        Me.TPDForcePriceUpdateCB.Name = "TPDForcePriceUpdateCB"
        Me.TPDForcePriceUpdateCB.Size = New System.Drawing.Size(212, 17)
        Me.TPDForcePriceUpdateCB.TabIndex = 14
        Me.TPDForcePriceUpdateCB.Text = "Update prices when TPD data updated"
        Me.TPDForcePriceUpdateCB.UseVisualStyleBackColor = True
        '
        'tpdLayButtonCC
        '
        Me.tpdLayButtonCC.Location = New System.Drawing.Point(811, 234)
        Me.tpdLayButtonCC.Name = "tpdLayButtonCC"
        Me.tpdLayButtonCC.Size = New System.Drawing.Size(54, 20)
        Me.tpdLayButtonCC.TabIndex = 13
        '
        'tpdBackButtonCC
        '
        Me.tpdBackButtonCC.Location = New System.Drawing.Point(811, 208)
        Me.tpdBackButtonCC.Name = "tpdBackButtonCC"
        Me.tpdBackButtonCC.Size = New System.Drawing.Size(54, 20)
        Me.tpdBackButtonCC.TabIndex = 12
        '
        'Label79
        '
        Me.Label79.AutoSize = True
        Me.Label79.Location = New System.Drawing.Point(591, 236)
        Me.Label79.Name = "Label79"
        Me.Label79.Size = New System.Drawing.Size(206, 13)
        Me.Label79.TabIndex = 11
        Me.Label79.Text = "Lay button on map actions custom column"
        '
        'Label78
        '
        Me.Label78.AutoSize = True
        Me.Label78.Location = New System.Drawing.Point(583, 213)
        Me.Label78.Name = "Label78"
        Me.Label78.Size = New System.Drawing.Size(214, 13)
        Me.Label78.TabIndex = 10
        Me.Label78.Text = "Back button on map actions custom column"
        '
        'TPDDisplayFurlongsOnMapCB
        '
        Me.TPDDisplayFurlongsOnMapCB.AutoSize = True
        Me.TPDDisplayFurlongsOnMapCB.Location = New System.Drawing.Point(25, 213)
        Me.TPDDisplayFurlongsOnMapCB.Name = "TPDDisplayFurlongsOnMapCB"
        Me.TPDDisplayFurlongsOnMapCB.Size = New System.Drawing.Size(153, 17)
        Me.TPDDisplayFurlongsOnMapCB.TabIndex = 9
        Me.TPDDisplayFurlongsOnMapCB.Text = "Display furlong grid on map"
        Me.TPDDisplayFurlongsOnMapCB.UseVisualStyleBackColor = True
        '
        'TPDEstimatedCB
        '
        Me.TPDEstimatedCB.AutoSize = True
        Me.TPDEstimatedCB.Location = New System.Drawing.Point(25, 419)
        Me.TPDEstimatedCB.Name = "TPDEstimatedCB"
        Me.TPDEstimatedCB.Size = New System.Drawing.Size(416, 17)
        Me.TPDEstimatedCB.TabIndex = 8
        Me.TPDEstimatedCB.Text = "Display estimated position in one second on map (actual position will not be show" &
    "n)"
        Me.TPDEstimatedCB.UseVisualStyleBackColor = True
        Me.TPDEstimatedCB.Visible = False
        '
        'TPDMapTopMostCB
        '
        Me.TPDMapTopMostCB.AutoSize = True
        Me.TPDMapTopMostCB.Location = New System.Drawing.Point(25, 189)
        Me.TPDMapTopMostCB.Name = "TPDMapTopMostCB"
        Me.TPDMapTopMostCB.Size = New System.Drawing.Size(223, 17)
        Me.TPDMapTopMostCB.TabIndex = 7
        Me.TPDMapTopMostCB.Text = "Keep map popup on top of other windows"
        Me.TPDMapTopMostCB.UseVisualStyleBackColor = True
        '
        'TPDProgressPosGroupBox
        '
        Me.TPDProgressPosGroupBox.Controls.Add(Me.TPDGridRowRB)
        Me.TPDProgressPosGroupBox.Controls.Add(Me.TPDGridColumnRB)
        Me.TPDProgressPosGroupBox.Location = New System.Drawing.Point(25, 68)
        Me.TPDProgressPosGroupBox.Name = "TPDProgressPosGroupBox"
        Me.TPDProgressPosGroupBox.Size = New System.Drawing.Size(387, 85)
        Me.TPDProgressPosGroupBox.TabIndex = 6
        Me.TPDProgressPosGroupBox.TabStop = False
        Me.TPDProgressPosGroupBox.Text = "Progress Bars Position"
        '
        'TPDGridRowRB
        '
        Me.TPDGridRowRB.AutoSize = True
        Me.TPDGridRowRB.Location = New System.Drawing.Point(6, 60)
        Me.TPDGridRowRB.Name = "TPDGridRowRB"
        Me.TPDGridRowRB.Size = New System.Drawing.Size(121, 17)
        Me.TPDGridRowRB.TabIndex = 1
        Me.TPDGridRowRB.TabStop = True
        Me.TPDGridRowRB.Text = "Under each grid row"
        Me.TPDGridRowRB.UseVisualStyleBackColor = True
        '
        'TPDGridColumnRB
        '
        Me.TPDGridColumnRB.AutoSize = True
        Me.TPDGridColumnRB.Location = New System.Drawing.Point(6, 28)
        Me.TPDGridColumnRB.Name = "TPDGridColumnRB"
        Me.TPDGridColumnRB.Size = New System.Drawing.Size(94, 17)
        Me.TPDGridColumnRB.TabIndex = 0
        Me.TPDGridColumnRB.TabStop = True
        Me.TPDGridColumnRB.Text = "As grid column"
        Me.TPDGridColumnRB.UseVisualStyleBackColor = True
        '
        'TPDKeyTB
        '
        Me.TPDKeyTB.Location = New System.Drawing.Point(78, 15)
        Me.TPDKeyTB.Name = "TPDKeyTB"
        Me.TPDKeyTB.Size = New System.Drawing.Size(334, 20)
        Me.TPDKeyTB.TabIndex = 5
        '
        'Label77
        '
        Me.Label77.AutoSize = True
        Me.Label77.Location = New System.Drawing.Point(22, 18)
        Me.Label77.Name = "Label77"
        Me.Label77.Size = New System.Drawing.Size(50, 13)
        Me.Label77.TabIndex = 4
        Me.Label77.Text = "TPD Key"
        '
        'EnableHttp2CB
        '
        Me.EnableHttp2CB.AutoSize = True
        Me.EnableHttp2CB.Location = New System.Drawing.Point(403, 513)
        Me.EnableHttp2CB.Name = "EnableHttp2CB"
        Me.EnableHttp2CB.Size = New System.Drawing.Size(102, 17)
        Me.EnableHttp2CB.TabIndex = 118
        Me.EnableHttp2CB.Text = "Enable HTTP/2"
        Me.EnableHttp2CB.UseVisualStyleBackColor = True
        '
        'Preferences
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(1001, 638)
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.Button3)
        Me.Controls.Add(Me.Button2)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Preferences"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Preferences"
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage1.PerformLayout()
        Me.TabPage2.ResumeLayout(False)
        Me.TabPage2.PerformLayout()
        CType(Me.GridAmountDecimals, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ToolTipInitialDelay, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SelecToolTipDelay, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridRowHeight, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox2.ResumeLayout(False)
        Me.TabPage3.ResumeLayout(False)
        Me.TabPage3.PerformLayout()
        CType(Me.LoadTodaysPlusHours, System.ComponentModel.ISupportInitialize).EndInit()
        Me.COMTabPage.ResumeLayout(False)
        Me.COMTabPage.PerformLayout()
        Me.TabPage5.ResumeLayout(False)
        Me.TabPage5.PerformLayout()
        CType(Me.LadderDepth, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LadderLastPriceMatchedChartWidth, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Highlight60SecsTradedVolValue, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NrLadders, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        CType(Me.StopLossOffset, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LadderRowHeight, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage6.ResumeLayout(False)
        Me.TabPage6.PerformLayout()
        Me.GroupBox10.ResumeLayout(False)
        Me.GroupBox10.PerformLayout()
        CType(Me.StreamConflationMs, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SecondsBeforeRefreshChange, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RefreshRateBeforeStart, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ThrottleLimitUpDown, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage7.ResumeLayout(False)
        Me.TabPage7.PerformLayout()
        CType(Me.ExcelFolderExpiryDays, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NotesPopUpMaxWidth, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MaxDiagLogFileSize, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage8.ResumeLayout(False)
        Me.TabPage8.PerformLayout()
        CType(Me.SecondsFromEventStartUD, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage9.ResumeLayout(False)
        Me.TabPage9.PerformLayout()
        CType(Me.ScrollBarsWidth, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox12.ResumeLayout(False)
        Me.GroupBox12.PerformLayout()
        Me.WithdDrawalRepriceOptions.ResumeLayout(False)
        Me.WithdDrawalRepriceOptions.PerformLayout()
        CType(Me.RollUpStakes, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.BalanceRefreshRate, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TabWidth, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox5.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        CType(Me.ChartMaxHours, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RefreshRate, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage10.ResumeLayout(False)
        Me.TabPage10.PerformLayout()
        Me.TabPage11.ResumeLayout(False)
        Me.GroupBox8.ResumeLayout(False)
        Me.GroupBox8.PerformLayout()
        CType(Me.ScreenRecordingLimit, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox7.ResumeLayout(False)
        Me.GroupBox7.PerformLayout()
        Me.GroupBox6.ResumeLayout(False)
        Me.GroupBox6.PerformLayout()
        Me.TabPage12.ResumeLayout(False)
        Me.GroupBox9.ResumeLayout(False)
        Me.GroupBox9.PerformLayout()
        CType(Me.LayWomPerc3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayWomPerc2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayWomPerc1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.BackWomPerc3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.BackWomPerc2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.BackWomPerc1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage13.ResumeLayout(False)
        Me.TabPage13.PerformLayout()
        CType(Me.LiveVideoExternalChromeSize, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox11.ResumeLayout(False)
        Me.GroupBox11.PerformLayout()
        Me.TabPage14.ResumeLayout(False)
        Me.TabPage14.PerformLayout()
        CType(Me.HistoricAutoAdvanceBefore, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.HistoricAutoAdvanceAfter, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.HistoricAfterClosedMinutes, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage15.ResumeLayout(False)
        Me.TabPage15.PerformLayout()
        Me.tpdMapTypeGB.ResumeLayout(False)
        Me.tpdMapTypeGB.PerformLayout()
        CType(Me.TPDHorseLength, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox14.ResumeLayout(False)
        Me.GroupBox14.PerformLayout()
        Me.TPDColorGroupBox.ResumeLayout(False)
        CType(Me.TPDRightGapPX, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TPDHorseLengthsOnGrid, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.tpdLayButtonCC, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.tpdBackButtonCC, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TPDProgressPosGroupBox.ResumeLayout(False)
        Me.TPDProgressPosGroupBox.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

End Class
