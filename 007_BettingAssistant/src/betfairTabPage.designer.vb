Partial Public Class betfairTabPage
    Inherits System.Windows.Forms.TabPage

    Public WithEvents leftPanel As CollapsibleGroupBox
    Private WithEvents selectMarketClose As Label
    Public WithEvents selectMarketBottomPanel2 As Panel
    Public WithEvents tickOffset As CustomNumericUpDown
    Public WithEvents tickOffsetFillPerc As CustomNumericUpDown
    Public WithEvents fillKillCheckBox As MyCheckBox
    Public WithEvents fillKillBfAPICheckBox As MyCheckBox
    Public WithEvents fillKillDelay As CustomNumericUpDown
    Public WithEvents ladderToGridButton As MyButton
    Private WithEvents gridToLadderButton As MyButton
    Private WithEvents ladderCloseAllLabel As Label
    Private WithEvents ladderCancelAllButton As MyButton
    Private WithEvents ladderLiveStreamButton As MyButton
    Private WithEvents ladderChartsButton As MyButton
    Public WithEvents AutoGreenCB As MyCheckBox
    Public WithEvents pricesPanelTableLayoutPanel As GridPanel
    Private WithEvents refreshBetsButton As MyButton
    Private WithEvents betsSplitter As Splitter
    Private WithEvents marketsSplitter As Splitter
    Private WithEvents quickPickSplitter As Splitter
    Public WithEvents gridInterface As StandardGridPanel
    Private WithEvents dutchLabel As Label
    Private WithEvents marketsRefreshButton As MyButton
    Private WithEvents autoRefreshTickBox As MyCheckBox
    Private WithEvents manualRefreshButton As MyButton
    Public WithEvents overrideBackOddsTB As MyTextBox
    Public WithEvents overrideLayOddsTB As MyTextBox
    Private WithEvents stopLossComp As ComboBox
    Private WithEvents stopLossOffset As OffsetNumericUpDown
    Private WithEvents stopLossSubmitButton As Button


    Public Event marketLoaded As marketLoadedEventHandler
    Public Event pricesDisplayUpdated As pricesDisplayUpdatedEventHandler
    Public Event betsUpdated As betsUpdatedEventHandler
    Public Shared Event marketSettled As marketSettledEventHandler
    Private WithEvents ladderChartType As ComboBox
    Public WithEvents tickOffsetDelay As CustomNumericUpDown
    Public WithEvents gridSortOrder As MyComboBox
    Public WithEvents backOffsetUpDown As OffsetNumericUpDown
    Public WithEvents layOffsetUpDown As OffsetNumericUpDown
    Public WithEvents altLevelProfitTickOffset As OffsetNumericUpDown
End Class
