Imports System.Threading
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Converters

''' <summary>
''' The server object behind the raldador_api_server pipe (Main.newServer): ComClientComClass
''' calls its public methods by name for each request of a client, with the request's Arguments in
''' order, and sends the return value back as {"result":...} (or as the object itself for the reply
''' types it lists). Each name and argument list is the one the COM-style client of part 005 sends;
''' the work is done by the older remoting server's methods wherever the operation is the same.
''' Events (completions asked for without waiting) go out on the events pipe through
''' APIRemoteLib.raiseComEvent.
''' </summary>
Public Class RemoteLibNew

    Private ReadOnly server As New RemoteLibRemoting
    Private ReadOnly bf As New BetfairAPI(True)
    Private ReadOnly exchAPI As New exchAPI

    Private Function tab(ByVal tabIndex As Integer) As betfairTabPage
        Return CType(MainForm.TabControl1.TabPages(tabIndex), betfairTabPage)
    End Function

#Region "Program and market details"

    Public Function baVersion(ByVal tabIndex As Integer) As String
        Return server.baVersion
    End Function

    Public Function getUserName(ByVal tabIndex As Integer) As String
        Return server.getUserName("")
    End Function

    Public Function userCurrency(ByVal tabIndex As Integer) As String
        Return server.userCurrency
    End Function

    Public Function exchangeRate(ByVal tabIndex As Integer) As Double
        Return server.getExchangeRate()
    End Function

    Public Function commissionRate(ByVal tabIndex As Integer) As Decimal
        Return server.getCommissionRate(tabIndex)
    End Function

    Public Function marketId(ByVal tabIndex As Integer) As Integer
        Return server.getMarketId(tabIndex)
    End Function

    Public Function marketName(ByVal tabIndex As Integer) As String
        Return server.getMarketName(tabIndex)
    End Function

    Public Function startTime(ByVal tabIndex As Integer) As DateTime
        Return server.getStartTime(tabIndex)
    End Function

    Public Function tabPageCount(ByVal tabIndex As Integer) As Integer
        Return server.getTabCount()
    End Function

    Public Function interfaceType(ByVal tabIndex As Integer) As Integer
        Return server.getInterfaceType(tabIndex)
    End Function

    Public Function setInterfaceType(ByVal value As Integer, ByVal tabIndex As Integer) As String
        CType(server, IRemoteLib.IRemoteLib).setInterfaceType(tabIndex, value)
        Return "OK"
    End Function

    Public Function keepBetType(ByVal tabIndex As Integer) As Integer
        Return server.getKeepBetType(tabIndex)
    End Function

    Public Function setKeepBetType(ByVal value As Integer, ByVal tabIndex As Integer) As String
        server.setKeepBetType(value, "", tabIndex)
        Return "OK"
    End Function

    Public Function refreshRate(ByVal tabIndex As Integer) As Double
        Return server.getRefreshRate("", tabIndex)
    End Function

    Public Function setRefreshRate(ByVal value As Double, ByVal tabIndex As Integer) As String
        server.setRefreshRate(value, "", tabIndex)
        Return "OK"
    End Function

    Public Function getSports(ByVal tabIndex As Integer) As String()
        Return server.getSports("")
    End Function

    Public Function getEvents(ByVal eventId As Double, ByVal tabIndex As Integer) As String()
        Return server.getEvents(eventId, "")
    End Function

    Public Function refreshMarkets(ByVal tabIndex As Integer) As Boolean
        Return server.refreshMarkets("")
    End Function

    Public Function processExcelTriggers(ByVal workbookName As String, ByVal worksheetName As String) As String
        server.processExcelTriggers(workbookName, worksheetName)
        Return "OK"
    End Function

#End Region

#Region "Tabs and quick pick list"

    ''' <summary>
    ''' The client sends 0 in the only slot. Returns the tab count (-1 on failure).
    ''' </summary>
    Public Function addTabPage(ByVal tabIndex As Integer) As Integer
        Return server.addTabPage()
    End Function

    Public Function deleteTabPage(ByVal tabIndex As Integer) As Integer
        Return server.deleteTabPage(tabIndex)
    End Function

    Public Function openMarket(ByVal eventId As Integer, ByVal tabIndex As Integer) As String
        Dim ret As String = server.openMarket(eventId, 1, "", tabIndex)
        If ret = "INVALID MARKET" Then Return ret
        Return "OK"
    End Function

    Public Function openFirstQuickPickMarket(ByVal tabIndex As Integer) As String
        Return server.openFirstQuickPickMarket("", tabIndex)
    End Function

    Public Function openNextQuickPickMarket(ByVal tabIndex As Integer) As String
        Return server.openNextQuickPickMarket("", tabIndex)
    End Function

    Public Function openPreviousQuickPickMarket(ByVal tabIndex As Integer) As String
        Return server.openPreviousQuickPickMarket("", tabIndex)
    End Function

    Public Function openLastQuickPickMarket(ByVal tabIndex As Integer) As String
        Return server.openLastQuickPickMarket("", tabIndex)
    End Function

    Public Function clearQuickPick(ByVal tabIndex As Integer) As Boolean
        Return server.clearQuickPick("", tabIndex)
    End Function

    Public Function addMarketToQuickPick(ByVal marketId As Integer, ByVal tabIndex As Integer) As Boolean
        Return server.addMarketToQuickPick("", CStr(marketId), tabIndex)
    End Function

    ''' <summary>
    ''' The older server answers "" for success; the client reads "OK".
    ''' </summary>
    Public Function loadQuickPickList(ByVal marketType As Integer, ByVal clearExisting As Boolean, ByVal tabIndex As Integer) As String
        Return okWhenEmpty(server.loadQuickPickList(CByte(marketType), "", tabIndex, clearExisting))
    End Function

    Public Function setQuickPickAutoSelect(ByVal waitUntilAfterOff As Boolean, ByVal timeBeforeOff As Integer, ByVal tabIndex As Integer) As String
        Return okWhenEmpty(server.setQuickPickAutoSelect(waitUntilAfterOff, timeBeforeOff, "", tabIndex))
    End Function

    Private Shared Function okWhenEmpty(ByVal ret As String) As String
        If ret = "" Then Return "OK"
        Return ret
    End Function

#End Region

#Region "Bets"

    ''' <summary>
    ''' "ok" once the tab has placed its field bets, "INVALID MARKET" without the tab, else the
    ''' error text.
    ''' </summary>
    Public Function backField(ByVal odds As Double, ByVal stake As Double, ByVal tabIndex As Integer) As String
        Return fieldResult(server.backField(odds, stake, "", tabIndex))
    End Function

    Public Function layField(ByVal odds As Double, ByVal stake As Double, ByVal tabIndex As Integer) As String
        Return fieldResult(server.layField(odds, stake, "", tabIndex))
    End Function

    ''' <summary>
    ''' The older server answers the bet refs of the tab's rows, or a single "INVALID MARKET" or
    ''' exception text.
    ''' </summary>
    Private Shared Function fieldResult(ByVal refs() As String) As String
        If refs.Length = 1 AndAlso (refs(0) = "INVALID MARKET" OrElse InStr(refs(0), "Exception") <> 0) Then Return refs(0)
        Return "ok"
    End Function

    ''' <summary>
    ''' selectionNumbers are the rows of the tab's grid and back_lay holds "B" or "L" per bet. The
    ''' older server takes one fill-or-kill delay for all bets, the first one here; the custom
    ''' column and bet category of each bet have no place in it. Without waiting the bets are
    ''' placed by an older server of the call's own, whose betPlaced listener sends each bet's
    ''' result to the client that placed it as the betsPlaced event.
    ''' </summary>
    Public Function placeBets(ByVal selectionNumbers() As Integer, ByVal back_lay() As String, ByVal prices() As Double, ByVal sizes() As Double, ByVal ip As String, ByVal tabIndex As Integer, ByVal waitForResult As Boolean,
                              ByVal tokens() As String, ByVal fillKillDelays() As Double, ByVal keepBetTypes() As Integer, ByVal useCustomCols() As Integer, ByVal betCategories() As Integer, ByVal thisInstance As Integer) As String()
        Dim fillKillDelay As Double
        If Not IsNothing(fillKillDelays) AndAlso fillKillDelays.Length > 0 Then fillKillDelay = fillKillDelays(0)
        Dim kBt() As Byte = Nothing
        If Not IsNothing(keepBetTypes) Then kBt = (From k In keepBetTypes Select CByte(k)).ToArray
        Dim placer As RemoteLibRemoting = server
        If Not waitForResult Then placer = New RemoteLibRemoting With {
            .betPlacedCallBack = Sub(betId, selecId, avgPriceMatched, sizeMatched, resultCode, token, tIndex) sendBetPlaced(betId, selecId, avgPriceMatched, sizeMatched, resultCode, token, tIndex, fillKillDelay, thisInstance)}
        Return placer.placeBets(selectionNumbers, back_lay, prices, sizes, ip, tabIndex, waitForResult, tokens, fillKillDelay, kBt)
    End Function

    ''' <summary>
    ''' The betsPlaced event of one bet: its result, runner name and, for a bet the exchange placed,
    ''' its market, side, price, stake, persistence, category and placed date as the exchange holds
    ''' them.
    ''' </summary>
    Private Sub sendBetPlaced(ByVal betId As Long, ByVal selecId As Integer, ByVal avgPriceMatched As Double, ByVal sizeMatched As Double, ByVal resultCode As String, ByVal token As String, ByVal tabIndex As Integer,
                              ByVal fillKillDelay As Double, ByVal thisInstance As Integer)
        Dim evnt As New Dictionary(Of String, Object) From {{"eventName", "betsPlaced"}, {"betId", CStr(betId)}, {"selecId", selecId}, {"selecName", tab(tabIndex).runnerName(selecId)},
            {"avgPriceMatched", avgPriceMatched}, {"sizeMatched", sizeMatched}, {"resultCode", resultCode}, {"token", token}, {"tabIndex", tabIndex}, {"fillKillDelay", fillKillDelay}, {"thisInstance", thisInstance}}
        Dim gbr As GetBetResp = If(betId = 0, Nothing, exchAPI.getBets({CStr(betId)}, False)?(0))
        If Not IsNothing(gbr) AndAlso gbr.errorCode = GetBetErrorEnum.OK Then
            With gbr.bet
                evnt("marketId") = .marketId : evnt("betType") = .betType.ToString : evnt("price") = .price : evnt("size") = .requestedSize
                evnt("betPersistenceType") = .betPersistenceType.ToString : evnt("betCategoryType") = .betCategoryType.ToString : evnt("placedDate") = .placedDate
            End With
        End If
        APIRemoteLib.raiseComEvent(objectToJson(evnt))
    End Sub

    Public Function cancelAllBets(ByVal tabIndex As Integer) As String
        Return okWhenEmpty(server.cancelAllBets("", tabIndex))
    End Function

    ''' <summary>
    ''' The size cancelled of each ref, in order.
    ''' </summary>
    Public Function cancelBets(ByVal ref() As String, ByVal tabIndex As Integer, ByVal eventId As Integer) As Double()
        Return (From r In ref Select server.cancelBet(r, tabIndex, "", eventId)).ToArray
    End Function

    Public Function cancelBet(ByVal ref As String, ByVal tabIndex As Integer, ByVal eventId As Integer) As Double
        Return server.cancelBet(ref, tabIndex, "", eventId)
    End Function

    Public Function getBet(ByVal ref As String, ByVal tabIndex As Integer) As String
        Return server.getBet("", ref, 1)
    End Function

    Public Function greenUpAll(ByVal tabIndex As Integer) As String
        Dim tP As betfairTabPage = tab(tabIndex)
        MainForm.Invoke(Sub() tP.placeMultiGreenUpBets(False))
        Return "OK"
    End Function

    ''' <summary>
    ''' The bet is read first for its market, as the older server's updateBet does.
    ''' </summary>
    Public Function updateBet(ByVal ref As String, ByVal oldOdds As Double, ByVal oldStake As Double, ByVal newOdds As Double, ByVal newStake As Double, ByVal tabIndex As Integer) As UpdateBetReply
        Dim ub As New UpdateBets With {.betId = Val(ref), .newPrice = newOdds, .newSize = newStake, .oldPrice = oldOdds, .oldSize = oldStake}
        Return sendUpdate(ub, Nothing, tabIndex)
    End Function

    Public Function updateBetPersistence(ByVal ref As String, ByVal betPersistence As Integer, ByVal tabIndex As Integer) As UpdateBetReply
        Return sendUpdate(New UpdateBets With {.betId = Val(ref)}, CType(betPersistence, BetPersistenceTypeEnum), tabIndex)
    End Function

    ''' <summary>
    ''' Without a new persistence the bet keeps its own; a persistence change keeps its price and
    ''' remaining size.
    ''' </summary>
    Private Function sendUpdate(ByVal ub As UpdateBets, ByVal persistence As BetPersistenceTypeEnum?, ByVal tabIndex As Integer) As UpdateBetReply
        SyncLock MainForm.server
            Dim tP As betfairTabPage = tab(tabIndex)
            Dim gbr As GetBetResp = bf.getBet(ub.betId, tP.ausMarket, False, 30000, True)
            ub.selectionId = gbr.bet.selectionId
            ub.handicap = gbr.bet.handicap
            ub.betType = gbr.bet.betType
            ub.oldBetPersistenceType = gbr.bet.betPersistenceType
            ub.newBetPersistenceType = If(persistence, gbr.bet.betPersistenceType)
            If persistence.HasValue Then
                ub.oldPrice = gbr.bet.price : ub.newPrice = gbr.bet.price
                ub.oldSize = gbr.bet.remainingSize : ub.newSize = gbr.bet.remainingSize
            End If
            Dim ubr As UpdateBetsResp = bf.updateBets({ub}, CStr(gbr.bet.marketId), False, 0, tP.ausMarket, tP, 30000)
            Return New UpdateBetReply With {.errorCode = ubr.errorCode, .betResults = ubr.betResults}
        End SyncLock
    End Function

    ''' <summary>
    ''' Each ref as one "~"-separated record of 24 "|" fields: ref, average price, status, side,
    ''' category, persistence, placed, matched and cancelled dates, matched size, price, remaining
    ''' size, size, selection id, handicap, selection name, profit, market id, error code, size
    ''' cancelled, cancelled date, fill-or-kill delay, tab index, token. Without waiting the reply is
    ''' "" and the records go out as getBetStatusComplete.
    ''' </summary>
    Public Function getBetStatus(ByVal ref() As String, ByVal waitForResult As Boolean, ByVal thisInstance As Integer) As String
        If waitForResult Then Return betStatusRecords(ref)
        Dim th As New Thread(Sub()
                                 Try
                                     APIRemoteLib.raiseComEvent(objectToJson(New Dictionary(Of String, Object) From {
                                         {"eventName", "getBetStatusComplete"}, {"res", betStatusRecords(ref)}, {"thisInstance", thisInstance}}))
                                 Catch ex As Exception
                                     logDiagnostic(Nothing, ex.ToString, Nothing)
                                 End Try
                             End Sub)
        th.IsBackground = True
        th.Start()
        Return ""
    End Function

    Private Function betStatusRecords(ByVal ref() As String) As String
        Dim records As New List(Of String)
        For Each b As GetBetResp In exchAPI.getBets(ref, False, False, True, False)
            If b.errorCode = GetBetErrorEnum.OK Then
                With b.bet
                    If .bspLiability.HasValue AndAlso .bspLiability <> 0 AndAlso .requestedSize = 0 Then .requestedSize = .bspLiability.Value
                    Dim sizeCancelled As Double = Math.Max(0, .requestedSize - .matchedSize - .remainingSize)
                    records.Add(String.Join("|", .betId, .avgPrice, .betStatus.ToString, .betType.ToString, .betCategoryType.ToString, .betPersistenceType.ToString,
                                            dateField(.placedDate), dateField(.matchedDate), dateField(.cancelledDate), .matchedSize, .price, .remainingSize, .requestedSize,
                                            .selectionId, .handicap, .selectionName, .profitAndLoss, .marketId, b.errorCode.ToString, sizeCancelled, dateField(.cancelledDate),
                                            0, tabOfMarket(.marketId), ""))
                End With
            Else
                records.Add(String.Join("|", "", 0, "", "", "", "", "", "", "", 0, 0, 0, 0, 0, 0, "", 0, 0, b.errorCode.ToString, 0, "", 0, -1, ""))
            End If
        Next
        Return String.Join("~", records)
    End Function

    Private Shared Function dateField(ByVal d As Date) As String
        If d = Date.MinValue Then Return ""
        Return d.ToLocalTime.ToString
    End Function

    ''' <summary>
    ''' The first tab showing the market, or -1.
    ''' </summary>
    Private Function tabOfMarket(ByVal marketId As Integer) As Integer
        For i As Integer = 0 To MainForm.TabControl1.TabCount - 1
            If TypeOf MainForm.TabControl1.TabPages(i) Is betfairTabPage AndAlso CStr(tab(i).currentMarketId) = CStr(marketId) Then Return i
        Next
        Return -1
    End Function

    ''' <summary>
    ''' The account funds as the exchange gives them; the client reads availBalance, balance and
    ''' exposure.
    ''' </summary>
    Public Function getBalance(ByVal tabIndex As Integer) As GetAccountFundsResp
        SyncLock MainForm.server
            Return New BetfairAPI(False).getAccountFunds(False, 30000, True, False, False)
        End SyncLock
    End Function

    ''' <summary>
    ''' The tab's bets and prices in the layered "~"/"|" text the automation server holds per tab;
    ''' "" while it holds none.
    ''' </summary>
    Public Function getBets(ByVal tabIndex As Integer) As String
        Return If(MainForm.apiServer.bets(tabIndex), "")
    End Function

    Public Function getPrices(ByVal tabIndex As Integer) As String
        Return If(MainForm.apiServer.prices(tabIndex), "")
    End Function

    Public Function getTpd(ByVal tabIndex As Integer) As String
        Return If(MainForm.apiServer.tpdData(tabIndex), "")
    End Function

#End Region

#Region "Prices depth and traded volume"

    ''' <summary>
    ''' The traded volume text of the tab's market with the tab's selection ids and names. Without
    ''' waiting the reply carries no data and the same object goes out as
    ''' getAllTradedVolumeComplete.
    ''' </summary>
    Public Function getAllTradedVolume(ByVal tabIndex As Integer, ByVal waitForResult As Boolean, ByVal thisInstance As Integer) As tradedVolumeStruc
        Dim res As New tradedVolumeStruc With {.tabIndex = tabIndex, .thisInstance = thisInstance}
        selectionMaps(tabIndex, res.selecIds, res.selecNames)
        If waitForResult Then
            res.result = server.getAllTradedVolume("", tabIndex, True)
            res.resultCode = "OK"
        Else
            runAndSend(Sub()
                           res.result = server.getAllTradedVolume("", tabIndex, True)
                           res.resultCode = "OK"
                       End Sub, res)
        End If
        Return res
    End Function

    Public Function getMarketDepth(ByVal tabIndex As Integer, ByVal waitForResult As Boolean, ByVal thisInstance As Integer) As marketDepthStruc
        Dim res As New marketDepthStruc With {.tabIndex = tabIndex, .thisInstance = thisInstance}
        selectionMaps(tabIndex, res.selecIds, res.selecNames)
        If waitForResult Then
            res.result = server.getMarketDepth("", tabIndex, True)
            res.resultCode = "OK"
        Else
            runAndSend(Sub()
                           res.result = server.getMarketDepth("", tabIndex, True)
                           res.resultCode = "OK"
                       End Sub, res)
        End If
        Return res
    End Function

    Public Function getMarketDepthString(ByVal tabIndex As Integer) As String
        Return server.getMarketDepth("", tabIndex, True)
    End Function

    Private Sub selectionMaps(ByVal tabIndex As Integer, ByRef ids() As String, ByRef names() As String)
        Dim map As Hashtable = tab(tabIndex).selecIdNames
        If IsNothing(map) Then map = New Hashtable
        ids = (From k As Object In map.Keys Select CStr(k)).ToArray
        names = (From k In ids Select CStr(map(k))).ToArray
    End Sub

    Private Shared Sub runAndSend(ByVal work As Action, ByVal evnt As Object)
        Dim th As New Thread(Sub()
                                 Try
                                     work()
                                     APIRemoteLib.raiseComEvent(objectToJson(evnt))
                                 Catch ex As Exception
                                     logDiagnostic(Nothing, ex.ToString, Nothing)
                                 End Try
                             End Sub)
        th.IsBackground = True
        th.Start()
    End Sub

#End Region

#Region "Runner details"

    ''' <summary>
    ''' The grid row of the runner named horse on the tab (the runner details arrays share its
    ''' index), or -1; -1 too while the tab has no race card, whose arrays are then unset.
    ''' </summary>
    Private Function runnerIndex(ByVal tP As betfairTabPage, ByVal horse As String) As Integer
        If IsNothing(tP.horsePastForm) Then Return -1
        For i As Integer = 0 To tP.BetsData.Rows.Count - 1
            If tP.BetsData.Rows(i).Item("Selection").ToString = horse Then Return i
        Next
        Return -1
    End Function

    Public Function getHorseForm(ByVal horse As String, ByVal tabIndex As Integer) As String
        Dim tP As betfairTabPage = tab(tabIndex), i As Integer = runnerIndex(tP, horse)
        If i < 0 Then Return ""
        Return If(tP.horsePastForm(i), "")
    End Function

    Public Function getDaysSinceLastRun(ByVal horse As String, ByVal tabIndex As Integer) As Integer
        Dim tP As betfairTabPage = tab(tabIndex), i As Integer = runnerIndex(tP, horse)
        If i < 0 Then Return -1
        Return tP.daysSinceLastRun(i)
    End Function

    Public Function getSaddleCloth(ByVal horse As String, ByVal tabIndex As Integer) As Integer
        Dim tP As betfairTabPage = tab(tabIndex), i As Integer = runnerIndex(tP, horse)
        If i < 0 Then Return -1
        Return CInt(Val(tP.raceCardNo(i)))
    End Function

    Public Function getMetaData(ByVal horse As String, ByVal tabIndex As Integer) As BA_COM_Betfair.SelectionMetaData
        Dim tP As betfairTabPage = tab(tabIndex), i As Integer = runnerIndex(tP, horse)
        Dim md As New BA_COM_Betfair.SelectionMetaData With {.selection = horse}
        If i < 0 Then Return md
        md.ageWeight = tP.ageWeight(i)
        md.bred = tP.bred(i)
        md.colourSex = tP.colourSex(i)
        md.dam = tP.dam(i)
        md.damSire = tP.damSire(i)
        md.daysSinceLastRun = CStr(tP.daysSinceLastRun(i))
        md.forecastPrice = tP.forecastPrice(i)
        md.form = tP.horsePastForm(i)
        md.jockey = tP.jockey(i)
        md.jockeyClaim = CStr(tP.jockeyClaim(i))
        md.officialRating = tP.officialRating(i)
        md.owner = tP.owner(i)
        md.saddleCloth = tP.raceCardNo(i)
        md.sire = tP.sire(i)
        md.stallDraw = CStr(tP.stallDraw(i))
        md.trainer = tP.trainer(i)
        md.wearing = tP.wearing(i)
        Return md
    End Function

#End Region

End Class

''' <summary>
''' The reply of updateBet and updateBetPersistence: an UpdateBetsResp whose codes are written by
''' name ("OK", ...), which is what the client compares them with.
''' </summary>
<JsonConverter(GetType(UpdateBetReply.NamedCodesConverter))>
Public Class UpdateBetReply
    Inherits UpdateBetsResp

    Public Class NamedCodesConverter
        Inherits JsonConverter

        Public Overrides ReadOnly Property CanRead As Boolean
            Get
                Return False
            End Get
        End Property

        Public Overrides Function CanConvert(objectType As Type) As Boolean
            Return objectType Is GetType(UpdateBetReply)
        End Function

        Public Overrides Sub WriteJson(writer As JsonWriter, value As Object, serializer As JsonSerializer)
            Dim r As UpdateBetReply = CType(value, UpdateBetReply)
            Dim s As New JsonSerializer
            s.Converters.Add(New StringEnumConverter)
            s.Serialize(writer, New UpdateBetsResp With {.errorCode = r.errorCode, .betResults = r.betResults})
        End Sub

        Public Overrides Function ReadJson(reader As JsonReader, objectType As Type, existingValue As Object, serializer As JsonSerializer) As Object
            Throw New NotSupportedException
        End Function
    End Class
End Class
