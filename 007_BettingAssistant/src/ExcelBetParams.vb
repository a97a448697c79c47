''' <summary>
''' Bets triggered from the Excel sheet in one pass, one array slot per bet. Odds and stakes
''' are kept as the text read from the sheet.
''' </summary>
Public Class ExcelBetParams
    Public newRefs() As String
    Public Market() As String
    Public subMarket() As Double
    Public selec() As Integer
    Public selecName() As String
    Public trigRowNr() As Integer
    Public betType() As String
    Public lastBetType() As String
    Public trigOdds() As String
    Public trigStake() As String
    Public trigSP() As Boolean
    Public trigTickOffset() As Integer
    Public trigTickAsPerc() As Boolean
    Public trigFixedOffset() As Decimal
    Public trigAutoLevel() As Boolean
    Public trigAutoLevelIfLosePerc() As Integer
    Public trigAutoLevelIfWinPerc() As Integer
    Public trigFillKill() As Decimal
    Public trigFillKillAPI() As Boolean
    Public trigStopLossTicks() As Integer
    Public trigStopLossOdds() As Decimal
    Public trigStopLossSliding() As Boolean
    Public trigStopLossLevel() As Boolean
    Public trigStopLossChase() As Boolean
    Public trigStopLossChaseDelay() As Decimal
    Public trigStopLossTicksAsPerc() As Boolean
    Public keepBet() As Byte
    Public trigInPlayAllowed() As Boolean
    Public trigBetDescription() As String
    Public trigBelowMin() As Boolean
    Public multiErrorMsg() As String
    Public matchedStakes() As Decimal
    Public matchedPrices() As Decimal

    ''' <summary>
    ''' Grows every array so that it holds slot index, keeping the slots already filled.
    ''' </summary>
    Public Sub resizeParams(ByVal index As Integer)
        ReDim Preserve newRefs(index)
        ReDim Preserve Market(index)
        ReDim Preserve subMarket(index)
        ReDim Preserve selec(index)
        ReDim Preserve selecName(index)
        ReDim Preserve trigRowNr(index)
        ReDim Preserve betType(index)
        ReDim Preserve lastBetType(index)
        ReDim Preserve trigOdds(index)
        ReDim Preserve trigStake(index)
        ReDim Preserve trigSP(index)
        ReDim Preserve trigTickOffset(index)
        ReDim Preserve trigTickAsPerc(index)
        ReDim Preserve trigFixedOffset(index)
        ReDim Preserve trigAutoLevel(index)
        ReDim Preserve trigAutoLevelIfLosePerc(index)
        ReDim Preserve trigAutoLevelIfWinPerc(index)
        ReDim Preserve trigFillKill(index)
        ReDim Preserve trigFillKillAPI(index)
        ReDim Preserve trigStopLossTicks(index)
        ReDim Preserve trigStopLossOdds(index)
        ReDim Preserve trigStopLossSliding(index)
        ReDim Preserve trigStopLossLevel(index)
        ReDim Preserve trigStopLossChase(index)
        ReDim Preserve trigStopLossChaseDelay(index)
        ReDim Preserve trigStopLossTicksAsPerc(index)
        ReDim Preserve keepBet(index)
        ReDim Preserve trigInPlayAllowed(index)
        ReDim Preserve trigBetDescription(index)
        ReDim Preserve trigBelowMin(index)
        ReDim Preserve multiErrorMsg(index)
        ReDim Preserve matchedStakes(index)
        ReDim Preserve matchedPrices(index)
    End Sub
End Class

''' <summary>
''' Bet updates triggered from the Excel sheet in one pass, one array slot per update.
''' </summary>
Public Class ExcelUpdateBetParams
    Public upd_ref() As String
    Public upd_newPrice() As String
    Public upd_newSize() As String
    Public upd_selec() As Integer
    Public upd_selecName() As String
    Public upd_stakeFlag() As Boolean

    ''' <summary>
    ''' Grows every array so that it holds slot index, keeping the slots already filled.
    ''' </summary>
    Public Sub resizeParams(ByVal index As Integer)
        ReDim Preserve upd_ref(index)
        ReDim Preserve upd_newPrice(index)
        ReDim Preserve upd_newSize(index)
        ReDim Preserve upd_selec(index)
        ReDim Preserve upd_selecName(index)
        ReDim Preserve upd_stakeFlag(index)
    End Sub
End Class
