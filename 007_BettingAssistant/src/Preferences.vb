' Declares the fields of the settings form: a control for each option (check boxes, numeric
' spinners, text and combo boxes, radio buttons in group boxes, tab pages), a font dialog and a
' file dialog, a native sound function with its file-name flag, a shared change event and a few
' plain state flags. Because the class is Partial, these fields join every other Partial Class
' Preferences declaration to form one Form type at compile time. The controls are Friend
' WithEvents. Handlers anywhere in the type can bind to them with Handles clauses, and other code
' in the assembly can read their values directly. The shared event lets listeners subscribe
' without holding a form instance.
Imports Betting_Assistant.HorseMarkets
Imports Betting_Assistant.MarketMapper
Imports System.ComponentModel

Partial Public Class Preferences
    Inherits Form
    ''' <summary>
    ''' Win32 PlaySound from winmm.dll. Declare Auto makes the runtime choose the ANSI or Unicode
    ''' entry point and marshal the string to match. When SND_FILENAME is passed in dwFlags, the
    ''' first argument is read as a path to a sound file. hModule is only consulted for resource
    ''' sounds, so file playback passes 0. The Win32 function returns nonzero when the sound was
    ''' started and zero when it could not be found or played.
    ''' </summary>
    Private Declare Auto Function PlaySound Lib "winmm.dll" (ByRef lpszSoundName As String, ByVal hModule As Integer, ByVal dwFlags As Integer) As Integer
    ''' <summary>
    ''' Win32 flag value 0x20000 (131072) that tells PlaySound the name is a file path. It can be
    ''' combined with other SND_ flags using Or.
    ''' </summary>
    Private Const SND_FILENAME As Integer = &H20000
    ''' <summary>
    ''' With WithEvents, assigning a new control to any of these fields detaches the Handles-bound
    ''' handlers from the old instance and attaches them to the new one. Setting a field to Nothing
    ''' detaches them all.
    ''' </summary>
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents Label18 As System.Windows.Forms.Label
    ''' <summary>
    ''' A CheckBox reports Checked = True for both the Checked and Indeterminate states. Code that
    ''' needs to tell the two apart must read CheckState instead.
    ''' </summary>
    Friend WithEvents Prices_API As System.Windows.Forms.CheckBox
    Friend WithEvents Label19 As System.Windows.Forms.Label
    ''' <summary>
    ''' When nothing is chosen, SelectedIndex is -1 and SelectedItem is Nothing. Any code reading
    ''' the chosen chart type has to allow for that case before calling members on the item.
    ''' </summary>
    Friend WithEvents DefaultLadderChart As System.Windows.Forms.ComboBox
    Friend WithEvents Label22 As System.Windows.Forms.Label
    Friend WithEvents ShowSilksOnLadder As System.Windows.Forms.CheckBox
    Friend WithEvents CentreLadderAtOddsByDefault As System.Windows.Forms.CheckBox
    Friend WithEvents CentreLadderAt As System.Windows.Forms.TextBox
    Friend WithEvents Label23 As System.Windows.Forms.Label
    Friend WithEvents ShowBelowMin As System.Windows.Forms.CheckBox
    Friend WithEvents ShowGreyhoundInfo As System.Windows.Forms.CheckBox
    ''' <summary>
    ''' CheckedItems and CheckedIndices hold only the ticked entries and are empty collections, not
    ''' Nothing, when none is ticked. Unless CheckOnClick is True, the first click on an unfocused
    ''' item only selects it without ticking.
    ''' </summary>
    Friend WithEvents AutoLoadMarketsList As System.Windows.Forms.CheckedListBox
    Friend WithEvents Label24 As System.Windows.Forms.Label
    Friend WithEvents BetfairWebServer As System.Windows.Forms.TextBox
    Friend WithEvents WinAndPlaceCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents IncludeBelowMinInMarketDepth As System.Windows.Forms.CheckBox
    ''' <summary>
    ''' NumericUpDown.Value is a Decimal kept within Minimum and Maximum. Setting it outside that
    ''' range throws ArgumentOutOfRangeException. CInt rounds halves to even, so a value of 2.5
    ''' becomes 2 and 3.5 becomes 4.
    ''' </summary>
    Friend WithEvents LadderRowHeight As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label25 As System.Windows.Forms.Label
    Friend WithEvents FontButton As System.Windows.Forms.Button
    Friend WithEvents Label26 As System.Windows.Forms.Label
    ''' <summary>
    ''' ShowDialog returns DialogResult.OK only when the user accepts. Only then does the Font
    ''' property hold the new choice, so a cancel leaves the previous font in place.
    ''' </summary>
    Friend WithEvents FontDialog1 As System.Windows.Forms.FontDialog
    Friend WithEvents LadderFontSize As System.Windows.Forms.TextBox
    Friend WithEvents Label27 As System.Windows.Forms.Label
    Friend WithEvents comPort As System.Windows.Forms.TextBox
    Friend WithEvents Label28 As System.Windows.Forms.Label
    Friend WithEvents AutoSelectFirstPresetStake As System.Windows.Forms.CheckBox
    Friend WithEvents UnmatchedBetsInLiab As System.Windows.Forms.CheckBox
    Friend WithEvents ThirtySecondSoundEnabled As System.Windows.Forms.CheckBox
    Friend WithEvents SuspendSoundEnabled As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents StopLossOffset As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label29 As System.Windows.Forms.Label
    Friend WithEvents AutoLoadOnNewPage As System.Windows.Forms.CheckBox
    Friend WithEvents Label31 As System.Windows.Forms.Label
    Friend WithEvents ChartMaxHours As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label30 As System.Windows.Forms.Label
    Friend WithEvents HighlightUnmatchedOdds As System.Windows.Forms.CheckBox
    Friend WithEvents Prices3DEffect As System.Windows.Forms.CheckBox
    Friend WithEvents TabPage11 As System.Windows.Forms.TabPage
    Friend WithEvents MouseOverHighlightsSelection As System.Windows.Forms.CheckBox
    Friend WithEvents SingleLevelProfit As System.Windows.Forms.CheckBox
    Friend WithEvents ReverseLadder As System.Windows.Forms.CheckBox
    Friend WithEvents BetsManagerVisible As System.Windows.Forms.CheckBox
    Friend WithEvents BettingOptionsVisible As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    ''' <summary>
    ''' Radio buttons with AutoCheck on that share the same parent container are mutually exclusive.
    ''' Checking one clears the other, and both raise CheckedChanged. A handler bound to both
    ''' buttons of this pair therefore runs twice per switch.
    ''' </summary>
    Friend WithEvents LadderIsDefault As System.Windows.Forms.RadioButton
    Friend WithEvents GridIsDefault As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    ''' <summary>
    ''' These three radio buttons form a single choice only if they share a parent. Until one is
    ''' checked, all three read False, and any code mapping them to a setting must decide what that
    ''' means.
    ''' </summary>
    Friend WithEvents CancelInPlay As System.Windows.Forms.RadioButton
    Friend WithEvents SPInPlay As System.Windows.Forms.RadioButton
    Friend WithEvents KeepInPlay As System.Windows.Forms.RadioButton
    Friend WithEvents PriceMoveChart As System.Windows.Forms.CheckBox
    Friend WithEvents ShadedMarketTree As System.Windows.Forms.CheckBox
    Friend WithEvents BackLayPricesShaded As System.Windows.Forms.CheckBox
    Friend WithEvents MultiRowTabs As System.Windows.Forms.CheckBox
    Friend WithEvents MarketTreeVisible As System.Windows.Forms.CheckBox
    Friend WithEvents NrLadders As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label32 As System.Windows.Forms.Label
    Friend WithEvents HideTreeTimes As System.Windows.Forms.CheckBox
    Friend WithEvents RightClickReversesBets As System.Windows.Forms.CheckBox
    Friend WithEvents CancelBetsOnLevelProfitGrid As System.Windows.Forms.CheckBox
    Friend WithEvents CancelBetsOnLevelProfitLadder As System.Windows.Forms.CheckBox
    Friend WithEvents GridRowHeight As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label33 As System.Windows.Forms.Label
    Friend WithEvents ThrottleLimitAdjust As System.Windows.Forms.CheckBox
    Friend WithEvents AutoCentre As System.Windows.Forms.CheckBox
    Friend WithEvents LadderDisplayJockey As System.Windows.Forms.CheckBox
    Friend WithEvents ExcludePlaceMarkets As System.Windows.Forms.CheckBox
    Friend WithEvents PlaceBeforeWin As System.Windows.Forms.CheckBox
    Friend WithEvents MarketInfoOnTab As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox5 As System.Windows.Forms.GroupBox
    Friend WithEvents CloseButtonOnTab As System.Windows.Forms.RadioButton
    Friend WithEvents RightClickCloseTab As System.Windows.Forms.RadioButton
    Friend WithEvents TwoLineTabTitle As System.Windows.Forms.CheckBox
    Friend WithEvents TabWidth As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label34 As System.Windows.Forms.Label
    Friend WithEvents Label35 As System.Windows.Forms.Label
    Friend WithEvents CrossMatching As System.Windows.Forms.CheckBox
    Friend WithEvents HiliteCrossMatching As System.Windows.Forms.CheckBox
    Friend WithEvents CalcTickPercOnDecimal As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox8 As System.Windows.Forms.GroupBox
    Friend WithEvents F3CancelsUnmatched As System.Windows.Forms.CheckBox
    Friend WithEvents ToggleStopLoss As System.Windows.Forms.CheckBox
    Friend WithEvents ToggleTickOffset As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox7 As System.Windows.Forms.GroupBox
    Friend WithEvents SpaceBarTogglesOverrideOdds As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox6 As System.Windows.Forms.GroupBox
    Friend WithEvents CClosesPosition As System.Windows.Forms.CheckBox
    Friend WithEvents ZCancelsLayBets As System.Windows.Forms.CheckBox
    Friend WithEvents XCancelsBackBets As System.Windows.Forms.CheckBox
    Friend WithEvents TickOffsetWaitMatch As System.Windows.Forms.CheckBox
    Friend WithEvents MouseWheelScrollsGrid As System.Windows.Forms.CheckBox
    Friend WithEvents HiliteQuickPickOnMouseOver As System.Windows.Forms.CheckBox
    Friend WithEvents Label37 As System.Windows.Forms.Label
    Friend WithEvents Label36 As System.Windows.Forms.Label
    Friend WithEvents SelecToolTipDelay As System.Windows.Forms.NumericUpDown
    Friend WithEvents StretchSilksImage As System.Windows.Forms.CheckBox
    Friend WithEvents Label38 As System.Windows.Forms.Label
    Friend WithEvents RetainQuickPickList As System.Windows.Forms.CheckBox
    Friend WithEvents Label39 As System.Windows.Forms.Label
    Friend WithEvents Label40 As System.Windows.Forms.Label
    Friend WithEvents BalanceRefreshRate As System.Windows.Forms.NumericUpDown
    Friend WithEvents TitleBarSubInfo As System.Windows.Forms.CheckBox
    Friend WithEvents TabPage12 As System.Windows.Forms.TabPage
    Friend WithEvents GroupBox9 As System.Windows.Forms.GroupBox
    ''' <summary>
    ''' Each of these six spinners clamps its own Value to its own Minimum and Maximum. Matching
    ''' ranges across the back and lay sides are not implied by the declarations.
    ''' </summary>
    Friend WithEvents LayWomPerc3 As System.Windows.Forms.NumericUpDown
    Friend WithEvents LayWomPerc2 As System.Windows.Forms.NumericUpDown
    Friend WithEvents LayWomPerc1 As System.Windows.Forms.NumericUpDown
    Friend WithEvents BackWomPerc3 As System.Windows.Forms.NumericUpDown
    Friend WithEvents BackWomPerc2 As System.Windows.Forms.NumericUpDown
    Friend WithEvents BackWomPerc1 As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label42 As System.Windows.Forms.Label
    Friend WithEvents Label41 As System.Windows.Forms.Label
    Friend WithEvents Label43 As System.Windows.Forms.Label
    Friend WithEvents Label45 As System.Windows.Forms.Label
    Friend WithEvents ToolTipInitialDelay As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label44 As System.Windows.Forms.Label
    Friend WithEvents FlashLastTraded As System.Windows.Forms.CheckBox
    Friend WithEvents StakingMode As System.Windows.Forms.ComboBox
    Friend WithEvents Label46 As System.Windows.Forms.Label
    Friend WithEvents F4TogglesCrossMatching As System.Windows.Forms.CheckBox
    Friend WithEvents MyBetsDisplayedByDefault As System.Windows.Forms.CheckBox
    Friend WithEvents LadderRightClickConditionalBet As System.Windows.Forms.CheckBox
    Friend WithEvents SaveTransLogOnExit As System.Windows.Forms.CheckBox
    Friend WithEvents SingleClickRedCursor As System.Windows.Forms.CheckBox
    Friend WithEvents SingleClickRedCursorLadder As System.Windows.Forms.CheckBox
    Friend WithEvents DisplayMarketPathInHeader As System.Windows.Forms.CheckBox
    Friend WithEvents gridCancelLayBetsHotKeyEnabled As System.Windows.Forms.CheckBox
    Friend WithEvents gridCancelBackBetsHotKeyEnabled As System.Windows.Forms.CheckBox
    Friend WithEvents SecondsBeforeRefreshChange As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label48 As System.Windows.Forms.Label
    Friend WithEvents RefreshRateBeforeStart As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label47 As System.Windows.Forms.Label
    Friend WithEvents SeparateRefreshBeforeStart As System.Windows.Forms.CheckBox
    Friend WithEvents ExcludeGreyhoundPlaceMarkets As System.Windows.Forms.CheckBox
    Friend WithEvents MatchedBetAlertEnabled As System.Windows.Forms.CheckBox
    Friend WithEvents Button8 As System.Windows.Forms.Button
    Friend WithEvents Button9 As System.Windows.Forms.Button
    Friend WithEvents MatchedBetAlertWAV As System.Windows.Forms.TextBox
    Friend WithEvents Label49 As System.Windows.Forms.Label
    Friend WithEvents hiliteUnselectedTabsOnBetMatch As System.Windows.Forms.CheckBox
    Friend WithEvents RememberPlaceBetPosition As System.Windows.Forms.CheckBox
    Friend WithEvents ExcludeBelowTotal As System.Windows.Forms.TextBox
    Friend WithEvents ExcludeBelowMatchedLabel As System.Windows.Forms.Label
    Friend WithEvents RightClickReverseBetsIncludeCustomCols As System.Windows.Forms.CheckBox
    Friend WithEvents KeepSelectionNameVisibleWhenHiding As System.Windows.Forms.CheckBox
    Friend WithEvents LadderStakeHotKeysEnabled As System.Windows.Forms.CheckBox
    Friend WithEvents LadderPopUpMinimiseWithMainWindow As CheckBox
    ''' <summary>
    ''' A public field with no WithEvents, so handlers cannot bind to its events with Handles. It
    ''' stays Nothing until some code assigns a tab page.
    ''' </summary>
    Public tb As betfairTabPage
    Friend WithEvents IgnoreRedLevelProfit As CheckBox
    Friend WithEvents SolidSelectionHilite As CheckBox
    Friend WithEvents GridColumnHeadersVisible As CheckBox
    Friend WithEvents GridStakeButtonsVisible As CheckBox
    Friend WithEvents KeepOffsetInPlay As RadioButton
    Friend WithEvents KeepOffsetAtSP As RadioButton
    Friend WithEvents LadderDisplayStakeChangingOdds As CheckBox
    Friend WithEvents SortSoccerFixturesByTime As CheckBox
    Friend WithEvents StaggerStartTimes As CheckBox
    Friend WithEvents DisplayStallDrawLadder As CheckBox
    Friend WithEvents GridDeleteKey As CheckBox
    Friend WithEvents GridPageUpDownKeys As CheckBox
    Friend WithEvents MaxDiagLogFileSize As NumericUpDown
    Friend WithEvents Label51 As Label
    Friend WithEvents Label52 As Label
    Friend WithEvents Label54 As Label
    Friend WithEvents Label53 As Label
    Friend WithEvents GridAmountDecimals As NumericUpDown
    Friend WithEvents TradedVolRatioOfLargestAmount As CheckBox
    Friend WithEvents LevelProfitChartInLevelProfitColumn As CheckBox
    Friend WithEvents TradedVolNextToLastPriceMatched As CheckBox
    Friend WithEvents Highlight60SecsTradedVolLabel As Label
    Friend WithEvents Highlight60SecsTradedVolValue As NumericUpDown
    Friend WithEvents Highlight60SecsTradedVolCB As CheckBox
    Friend WithEvents LadderLastPriceMatchedChartWidth As NumericUpDown
    Friend WithEvents Label55 As Label
    Friend WithEvents GridAltKeyReversesOdds As CheckBox
    Friend WithEvents RollUpStakes As NumericUpDown
    Friend WithEvents LadderDepth As NumericUpDown
    Friend WithEvents Label56 As Label
    Friend WithEvents ShowCrossMatchedPrices As CheckBox
    Friend WithEvents HiliteCrossover As CheckBox
    Friend WithEvents MaxLiabPopupEnabled As CheckBox
    Friend WithEvents WithdDrawalRepriceOptions As GroupBox
    ''' <summary>
    ''' Setting Checked = True on one of these radio buttons in code also clears its checked
    ''' siblings in the same container. This raises CheckedChanged just as a click would.
    ''' </summary>
    Friend WithEvents WithdrawalCancel As RadioButton
    Friend WithEvents WithdrawalReprice As RadioButton
    Friend WithEvents WithdrawalDontReprice As RadioButton
    Friend WithEvents Label50 As Label
    Friend WithEvents QuickPickExcludeText As TextBox
    Friend WithEvents Label57 As Label
    Friend WithEvents ThrottleWarningLabel As Label
    Friend WithEvents ShowJockeyOnGrid As CheckBox
    Friend WithEvents AllowUnmatchedSPInPlay As CheckBox
    Friend WithEvents PlaceOrderWaitMatch As CheckBox
    Friend WithEvents StreamPricesCB As CheckBox
    Friend WithEvents StreamOrdersCB As CheckBox
    ''' <summary>
    ''' A Shared event belongs to the type, not to a form instance. Listeners attach with AddHandler
    ''' Preferences.preferencesChanged, and raising it with no subscribers does nothing. A
    ''' subscriber stays referenced by the event until RemoveHandler is called, even after any
    ''' Preferences window is closed.
    ''' </summary>
    Public Shared Event preferencesChanged As preferencesChangedEventHandler
    ''' <summary>
    ''' These public Boolean flags start False on each new form. A caller reading one sees False
    ''' unless code in the form has set it.
    ''' </summary>
    Public proxyServerChanged As Boolean
    Public streamPricesChanged As Boolean
    Public streamOrdersChanged As Boolean
    ''' <summary>
    ''' These private values start False and 0 and are reachable only from code in this type.
    ''' Reading them before they are assigned gives those defaults, not the current control states.
    ''' </summary>
    Private streamPricesInitial As Boolean
    Private streamOrdersInitial As Boolean
    Private showVirtualPricesInitial As Boolean
    ''' <summary>
    ''' StreamConflationMs.Value is a Decimal. Comparing it with this Integer widens the Integer, so
    ''' 250 equals 250.0, but a spinner with DecimalPlaces above zero holding 250.5 would never
    ''' compare equal.
    ''' </summary>
    Private streamConflateMsInitial As Integer
    Friend WithEvents GroupBox10 As GroupBox
    Friend WithEvents Label59 As Label
    Friend WithEvents Label58 As Label
    Friend WithEvents StreamConflationMs As NumericUpDown
    Friend WithEvents Label60 As Label
    Friend WithEvents DisplaySaddleClothLadder As CheckBox
    Friend WithEvents NotesPopUpMaxWidth As NumericUpDown
    Friend WithEvents Label61 As Label
    Friend WithEvents MCentresAllLaddersCheckBox As CheckBox
    Friend WithEvents QuickPickFontTB As TextBox
    Friend WithEvents Label88 As Label
    Friend WithEvents MenuFontSizeTB As TextBox
    Friend WithEvents Label89 As Label
    Friend WithEvents tpdMapTypeGB As GroupBox
    Friend WithEvents TPDOutLineRB As RadioButton
    Friend WithEvents TPDSatelliteRB As RadioButton
    Friend WithEvents ScrollBarsWidth As NumericUpDown
    Friend WithEvents Label90 As Label
    ''' <summary>
    ''' The state of a check box like this takes effect only where some code reads Checked. Changing
    ''' the box alone alters nothing elsewhere.
    ''' </summary>
    Friend WithEvents DPIAwareCB As CheckBox
    Friend WithEvents ButtonBordersBtn As CheckBox
    Friend WithEvents EnableHttp2CB As CheckBox
    Friend WithEvents FullPricesStreamByDefaultCheckBox As CheckBox
    ''' <summary>
    ''' Components added to this container are disposed when the container itself is disposed. It is
    ''' Nothing until assigned, so any disposal code must test it first.
    ''' </summary>
    Private components As System.ComponentModel.IContainer
    ''' <summary>
    ''' FileName holds the chosen full path only after ShowDialog returns DialogResult.OK. Once the
    ''' user cancels, the property keeps whatever it held before.
    ''' </summary>
    Friend WithEvents OpenFileDialog1 As OpenFileDialog
    Friend WithEvents Button2 As Button
    Friend WithEvents Button3 As Button
    ''' <summary>
    ''' A private Boolean that starts False on each new form and keeps that value until code in this
    ''' type sets it.
    ''' </summary>
    Private ignoreTPDCheckChange As Boolean
End Class
