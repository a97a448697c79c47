' Sends cash-out set and cancel requests for a market as JSON strings via postPage, and reduces
' each reply to a Boolean. getStartTimesByMarketTest splits the ids in allMarketPaths into
' batches, starts four listMarketCatalogue requests per batch, and logs the time spent. exchMarket
' is a plain data holder for one market. DecimalStringComparer orders values by their numeric
' value, not by their text.
Imports System.Globalization

Partial Public Class exchAPI

    Private Structure betdaqXSPEvent
        Public marketTypes As Hashtable
    End Structure

    Public Structure pendingIdTimeStamped
        Public pendingId As String
        Public marketId As String
        Public timeStamp As DateTime
    End Structure

    Public Enum eventRelatedBy
        jockey = 0
        trainer = 1
    End Enum

    Friend Delegate Sub doPostDataCallBack(ByVal t As String, ByVal token As String, ByVal reqUrl As String, ByVal reqData As String)

    Public Delegate Sub matchbetOrdersUpdatedEventHandler()
    Public Delegate Sub betdaqOrdersUpdatedEventHandler()
    Public Delegate Sub marketSettledEventHandler(marketId As String)

    Public Async Function cancelCashOut(marketId As String) As Task(Of Boolean)
        Try
            ' The doubled braces are literal braces in String.Format, so a marketId of 1.5 gives
            ' {"marketId":"1.5"}.
            Dim data As String = String.Format("{{""marketId"":""{0}""}}", marketId)
            Dim response As String = Await postPage(cashoutURL & "cancelAutoCashout?alt=json", 2000, data).ConfigureAwait(False)
            ' Only the exact reply "true" counts as success. Any exception is swallowed and
            ' reported as False.
            Return (response = "true")
        Catch
        End Try
        Return False
    End Function

    Public Async Function setCashOut(marketId As String, profit As Decimal) As Task(Of Boolean)
        Try
            Dim data As String = String.Format("{{""marketId"":""{0}"",""condition"":{{""profit"":{1},""currencyCode"":""{2}""}}}}",
                                                                marketId,
                                                                profit.ToString(CultureInfo.InvariantCulture),
                                                                sessionCurrency)
            Dim response As String = Await postPage(cashoutURL & "addAutoCashout?alt=json", 2000, data).ConfigureAwait(False)
            Return (response = "true")
        Catch
        End Try
        Return False
    End Function

    ''' <summary>
    ''' As an Async Sub it cannot be awaited, and the empty Catch hides every failure. Callers only
    ''' see the logged timing.
    ''' </summary>
    Public Async Sub getStartTimesByMarketTest(Optional batchSize As Integer = 1000)


        Try
            Dim sw As New Stopwatch
            Dim postdata As String
            Dim path As MarketPath
            Dim singleTasks As New List(Of Task(Of String))

            ' The synchronized wrapper around the shared token list lets it be cleared while the
            ' requests started below may also touch it.
            Dim getStartTimesByMarketTokens_sync = ArrayList.Synchronized(getStartTimesByMarketTokens)

            sw.Reset()
            sw.Start()

            Dim runners As String = ""

            Dim rowCounterBatch As Integer = 0
            Dim rowCounterTotal As Integer = -1

            getStartTimesByMarketTokens_sync.Clear()

            getStartTimesByMarketTokensReset.Reset()

            For Each entry As DictionaryEntry In allMarketPaths

                path = CType(entry.Value, MarketPath)
                rowCounterTotal += 1
                rowCounterBatch += 1
                ' Each id is quoted and followed by a comma. The trailing comma is cut off by Mid
                ' before the request is built.
                runners &= """" & path.id & ""","

                ' The counter starts at 0, so with batchSize 1000 a flush comes every 1000
                ' markets, the first at the 1000th market. The last entry always flushes
                ' whatever remains.
                If ((rowCounterBatch Mod batchSize = 0 And rowCounterBatch > 0) Or
                    rowCounterTotal = allMarketPaths.Count - 1) And runners <> "" Then

                    ' The four requests of a batch cover every pairing of turnInPlayEnabled and
                    ' bspOnly over the same ids. maxResults is sent as a quoted string.
                    postdata = "{" & """filter"":" & "{""marketIds"":" & "[" & Mid(runners, 1, Len(runners) - 1) & "],""turnInPlayEnabled"":""true"",""bspOnly"":""true""" & "}" &
                                ",""marketProjection"":[""MARKET_START_TIME""]" & "," & """maxResults""" & ":""" & batchSize & """}"
                    ' Each body is copied into its own local because the lambda captures the
                    ' variable, not its value. Capturing postdata, which is reassigned below,
                    ' could send a later body.
                    Dim request1 As String = postdata
                    singleTasks.Add(Task.Run(Function() doPostData(apiURL + "listMarketCatalogue/", request1, 5000)))

                    postdata = "{" & """filter"":" & "{""marketIds"":" & "[" & Mid(runners, 1, Len(runners) - 1) & "],""turnInPlayEnabled"":""true"",""bspOnly"":""false""" & "}" &
                                ",""marketProjection"":[""MARKET_START_TIME""]" & "," & """maxResults""" & ":""" & batchSize & """}"
                    Dim request2 As String = postdata
                    singleTasks.Add(Task.Run(Function() doPostData(apiURL + "listMarketCatalogue/", request2, 5000)))

                    postdata = "{" & """filter"":" & "{""marketIds"":" & "[" & Mid(runners, 1, Len(runners) - 1) & "],""turnInPlayEnabled"":""false"",""bspOnly"":""true""" & "}" &
                                ",""marketProjection"":[""MARKET_START_TIME""]" & "," & """maxResults""" & ":""" & batchSize & """}"
                    Dim request3 As String = postdata
                    singleTasks.Add(Task.Run(Function() doPostData(apiURL + "listMarketCatalogue/", request3, 5000)))

                    postdata = "{" & """filter"":" & "{""marketIds"":" & "[" & Mid(runners, 1, Len(runners) - 1) & "],""turnInPlayEnabled"":""false"",""bspOnly"":""false""" & "}" &
                                ",""marketProjection"":[""MARKET_START_TIME""]" & "," & """maxResults""" & ":""" & batchSize & """}"
                    Dim request4 As String = postdata
                    singleTasks.Add(Task.Run(Function() doPostData(apiURL + "listMarketCatalogue/", request4, 5000)))

                    ' Clearing the list starts the next batch with no leftover ids.
                    runners = ""

                End If

            Next

            ' The stopwatch stops before the requests are awaited. The logged time therefore
            ' covers building and starting them, not their completion.
            sw.Stop()

            Dim result = Await Task.WhenAll(singleTasks)
            logDiagnostic(Nothing, "getStartTimesByMarket elapsed ms:" & sw.ElapsedMilliseconds, Nothing)
        Catch

        End Try

    End Sub
End Class

''' <summary>
''' One market's descriptive fields. startTime and startTimeSoccerFixture are typed Object, so
''' callers must convert them.
''' </summary>
Public Class exchMarket
    Public eventId As Integer
    Public parentId As Integer
    Public eventName As String
    Public venue As String
    Public eventTypeId As Integer
    Public eventTypeName As String
    Public startTime As Object
    Public startTimeSoccerFixture As Object
    Public timeZone As String
    Public exchangeId As Integer
    Public filterDate As Date
    Public binaryMarket As Boolean
    Public turnInPlay As Boolean
    Public bspMarket As Boolean
    Public inPlay As Boolean
    Public showTime As Boolean
    Public isCrossMatched As Boolean
    Public numberOfWinners As Integer
    Public totalMatched As Decimal
End Class

Public Class DecimalStringComparer
    Implements IComparer

    Public Function Compare(x As Object, y As Object) As Integer Implements IComparer.Compare
        ' Val reads the leading number with a period as separator. So "10.5" sorts after "9",
        ' unlike a text compare, and text with no leading number counts as 0.
        Return Decimal.Compare(Val(x), Val(y))
    End Function

End Class
