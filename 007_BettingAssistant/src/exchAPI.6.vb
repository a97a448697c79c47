' Converts exchange responses into the program's common response shapes: market lists with
' runners, a market's applied commission, and a single bet. Both market readers make one batched
' call to getBetdaqMarketsInformation. They match each returned market back to the caller's slot
' by numeric id, build a Market with active and removed runners, and attach per-runner metadata
' from getBetdaqMetaData. getMarketProfitAndLoss posts a JSON request under a temporarily forced
' en-US culture and restores the caller's culture afterwards. getBet hands off to an
' exchange-specific reader. Option Strict Off is needed for the late-bound "!" lookup on decoded
' JSON and for the implicit Double-to-Long conversion of Val results.
Option Strict Off
Option Explicit On

Imports System.Web
Imports System.Timers

Imports JSON

Imports System.Security.Cryptography.X509Certificates
Imports System.Security.Authentication
Imports System.Threading

Imports System.Globalization
Imports Betting_Assistant.RacingPostService
Imports System.Runtime.Remoting.Metadata.W3cXsd2001
Imports System.ComponentModel
Imports Newtonsoft.Json.Linq
Imports Betting_Assistant.betfair
Imports Betting_Assistant.Betting
Imports System.Net.WebRequestMethods
Imports System.Net.WebSockets
Imports Betting_Assistant.BetdaqExchangeService

Partial Public Class exchAPI


    ''' <summary>
    ''' Returns one GetMarketResp per requested id, in the caller's order. Each slot ends up holding
    ''' a Market, holding API_ERROR, or left as first constructed when the exchange returns nothing
    ''' for that id.
    ''' </summary>
    Private Function getMarketsBetdaq(marketId() As String, ausMarket As Boolean, locale As String, timeout As Integer) As GetMarketResp()
        'ausMarket is ignored (used by Betfair method)

        Dim ausPlaceMarket As Boolean

        ' An empty marketId array gives Dim respRec(-1), an empty array, so every loop below is
        ' skipped for that array.
        Dim respRec(marketId.Length - 1) As GetMarketResp

        Dim resp2 As betdaq.GetMarketInformationResponse
        Dim runners() As Runner
        Dim removedRunners() As Runner
        Dim bqMarket As Market
        Dim Pos As Integer
        Dim m As Integer
        Dim i As Integer
        Dim j As Integer
        Dim k As Integer
        Dim metadataMarket As Hashtable

        Dim q As Integer
        Dim inst As String
        Dim numb As String

        Dim key As String


        ' Every slot is created before the Try so that the error paths and the Catch block can set
        ' errorCode or test .market without null checks.
        For i = 0 To marketId.Length - 1
            respRec(i) = New GetMarketResp
        Next i


        Try

            Dim BqmarketId() As Long
            ReDim BqmarketId(marketId.Length - 1)

            For m = 0 To marketId.Length - 1

                ' Val reads the leading numeric part of the text, so "123456" becomes 123456 and
                ' text with no leading digits becomes 0. The result is converted implicitly to
                ' Long.
                BqmarketId(m) = Val(marketId(m))
            Next m

            resp2 = getBetdaqMarketsInformation(BqmarketId, timeout)

            ' A missing response marks every slot as API_ERROR, and the following If then skips
            ' all parsing.
            If IsNothing(resp2) Then
                'API error
                For m = 0 To respRec.Length - 1
                    respRec(m).errorCode = GetMarketErrorEnum.API_ERROR
                Next m
            End If

            ' The outcome depends on the text of ReturnStatus.Description. A description other
            ' than the two handled below leaves every slot as constructed, with no market and no
            ' error set.
            If Not IsNothing(resp2) Then

                'Interpret Betdaq response
                Select Case resp2.ReturnStatus.Description

                    Case "Success"

                        ' The order of returned markets is not assumed. A linear search maps each
                        ' one back to its requested index. If an id was requested twice, only its
                        ' first position is filled, and the later duplicate stays empty.
                        For i = 0 To resp2.Markets.Length - 1
                            Pos = -1
                            For m = 0 To BqmarketId.Length - 1
                                If BqmarketId(m) = resp2.Markets(i).Id Then
                                    Pos = m
                                    Exit For
                                End If
                            Next m

                            ' A returned market whose id was not requested is skipped.
                            If Pos <> -1 Then

                                bqMarket = New Market

                                ' A market named "Place Market" that carries a RaceGrade is passed
                                ' to the metadata lookup as a place market. That flag only changes
                                ' the getBetdaqMetaData call.
                                If resp2.Markets(i).Name = "Place Market" And Not IsNothing(resp2.Markets(i).RaceGrade) Then
                                    ausPlaceMarket = True
                                Else
                                    ausPlaceMarket = False
                                End If

                                ' Passing resp2 lets the metadata builder use the response already
                                ' fetched. The table it returns is queried by normalised runner
                                ' name for active runners and by selection id text for removed
                                ' runners.
                                metadataMarket = getBetdaqMetaData(CStr(resp2.Markets(i).Id), ausPlaceMarket, locale, resp2)

                                ' VB string comparison treats a Nothing RaceGrade as "", so a
                                ' market without a grade gets bspMarket False. A graded
                                ' single-winner market gets True, while a graded market with
                                ' NumberOfWinningSelections of 3 gets False.
                                If resp2.Markets(i).RaceGrade <> "" And resp2.Markets(i).NumberOfWinningSelections = 1 Then
                                    bqMarket.bspMarket = True
                                Else
                                    bqMarket.bspMarket = False
                                End If

                                ' The fields below with no counterpart in the Betdaq response are
                                ' filled with empty strings, zeros or False, so consumers always
                                ' read defined values.
                                bqMarket.completeMarketId = resp2.Markets(i).Id.ToString
                                bqMarket.countryISO3 = ""
                                bqMarket.discountAllowed = False
                                bqMarket.eventType = ""
                                bqMarket.eventTypeId = 0
                                bqMarket.hasSilks = False
                                bqMarket.interval = 0
                                bqMarket.licenceId = 0
                                bqMarket.marketBaseRate = 0
                                bqMarket.marketDescription = ""
                                bqMarket.marketDescriptionHasDate = False
                                bqMarket.marketDisplayTime = resp2.Markets(i).StartTime
                                bqMarket.marketId = resp2.Markets(i).Id
                                ' Status 4 (closed) and 6 (settled) both map to CLOSED. Any other
                                ' code, such as 5, leaves marketStatus at whatever New Market
                                ' initialised.
                                Select Case resp2.Markets(i).Status
                                    Case 1 'betdaq.TdaqMarketStatus.TdaqMarketStatusInactive
                                        bqMarket.marketStatus = MarketStatusEnum.INACTIVE
                                    Case 2 'betdaq.TdaqMarketStatus.TdaqMarketStatusOpen
                                        bqMarket.marketStatus = MarketStatusEnum.ACTIVE
                                    Case 3 'betdaq.TdaqMarketStatus.TdaqMarketStatusSuspended
                                        bqMarket.marketStatus = MarketStatusEnum.SUSPENDED
                                    Case 4 'betdaq.TdaqMarketStatus.TdaqMarketStatusClosed
                                        bqMarket.marketStatus = MarketStatusEnum.CLOSED
                                    Case 6 'betdaq.TdaqMarketStatus.TdaqMarketStatusSettled
                                        bqMarket.marketStatus = MarketStatusEnum.CLOSED
                                End Select
                                bqMarket.marketTime = resp2.Markets(i).StartTime
                                bqMarket.marketType = MarketTypeEnum.O
                                bqMarket.menuPath = Nothing
                                bqMarket.name = resp2.Markets(i).Name
                                bqMarket.numberOfWinners = resp2.Markets(i).NumberOfWinningSelections
                                bqMarket.parentEventId = 0
                                bqMarket.runnersMayBeAdded = False
                                bqMarket.turnInPlay = resp2.Markets(i).IsInRunningAllowed
                                bqMarket.unit = ""
                                ' Resetting to zero-length arrays for each market stops runners
                                ' from the previous market leaking in. It also means a market with
                                ' no active or no removed selections still gets a non-null empty
                                ' array.
                                ReDim runners(-1)
                                ReDim removedRunners(-1)


                                ' j and k hold the last filled index of runners and
                                ' removedRunners. Starting them at -1 makes the first increment
                                ' land on index 0.
                                j = -1
                                k = -1
                                For m = 0 To resp2.Markets(i).Selections.Length - 1

                                    ' Selection status 4 marks a removed runner. Every other
                                    ' status is treated as an active runner.
                                    If resp2.Markets(i).Selections(m).Status <> 4 Then
                                        j += 1
                                        ' ReDim Preserve grows the array by one slot and keeps the
                                        ' runners already added.
                                        ReDim Preserve runners(j)
                                        runners(j) = New Runner
                                        runners(j).handicap = 0
                                        runners(j).name = Trim(resp2.Markets(i).Selections(m).Name)

                                        ' The metadata table is keyed by the normalised name, so
                                        ' the lookup uses the same normalisation rather than the
                                        ' raw trimmed name.
                                        key = normaliseHorseName(runners(j).name)

                                        If metadataMarket.ContainsKey(key) Then
                                            ' The cast returns the Hashtable object stored in
                                            ' metadataMarket itself, so the CLOTH_NUMBER_ALPHA
                                            ' entry added below is also visible through
                                            ' metadataMarket.
                                            runners(j).metaData = CType(metadataMarket.Item(key), Hashtable)

                                            ' The cloth number is split off only when silks
                                            ' metadata exists. For "3 Red Rum", q is 2, numb is
                                            ' "3" (numeric), so CLOTH_NUMBER_ALPHA becomes "3" and
                                            ' the name becomes "Red Rum". For "Red Rum", numb is
                                            ' "Red", which is not numeric, so nothing changes. A
                                            ' name with no space gives q = 0 and is also left
                                            ' alone.
                                            If runners(j).metaData.ContainsKey("COLOURS_FILENAME") Then
                                                bqMarket.hasSilks = True
                                                inst = runners(j).name
                                                q = InStr(inst, " ")
                                                If q <> 0 Then
                                                    numb = Mid(inst, 1, q - 1)
                                                    If IsNumeric(numb) Then
                                                        ' Hashtable.Add throws if CLOTH_NUMBER_ALPHA already
                                                        ' exists. That exception ends the whole parse in the
                                                        ' Catch block, which sets API_ERROR on every slot
                                                        ' not yet filled.
                                                        runners(j).metaData.Add("CLOTH_NUMBER_ALPHA", numb)
                                                        runners(j).name = Mid(inst, q + 1)
                                                    End If
                                                End If
                                            End If
                                        Else
                                            ' Runners without metadata carry Nothing, so consumers
                                            ' must check metaData before reading it.
                                            runners(j).metaData = Nothing
                                        End If

                                        runners(j).selectionId = resp2.Markets(i).Selections(m).Id

                                    Else

                                        'REMOVED RUNNER
                                        k += 1
                                        ReDim Preserve removedRunners(k)

                                        removedRunners(k) = New Runner
                                        removedRunners(k).handicap = 0
                                        removedRunners(k).name = Trim(resp2.Markets(i).Selections(m).Name)


                                        ' Unlike active runners, removed runners are looked up by
                                        ' their selection id as text, not by normalised name.
                                        If metadataMarket.ContainsKey(resp2.Markets(i).Selections(m).Id.ToString) Then

                                            removedRunners(k).metaData = CType(metadataMarket.Item(resp2.Markets(i).Selections(m).Id.ToString), Hashtable)


                                            If removedRunners(k).metaData.ContainsKey("COLOURS_FILENAME") Then
                                                bqMarket.hasSilks = True
                                                inst = removedRunners(k).name
                                                q = InStr(inst, " ")
                                                If q <> 0 Then
                                                    numb = Mid(inst, 1, q - 1)
                                                    If IsNumeric(numb) Then
                                                        removedRunners(k).metaData.Add("CLOTH_NUMBER_ALPHA", numb)
                                                        removedRunners(k).name = Mid(inst, q + 1)
                                                    End If
                                                End If
                                            End If
                                        Else
                                            removedRunners(k).metaData = Nothing
                                        End If

                                        removedRunners(k).selectionId = resp2.Markets(i).Selections(m).Id

                                    End If
                                Next m

                                bqMarket.runners = runners
                                bqMarket.removedRunners = removedRunners

                                ' The finished market is stored at the caller's original index,
                                ' not at the index in the response.
                                respRec(Pos).market = bqMarket

                            End If


                        Next i


                    ' For a market the exchange reports as nonexistent but still echoes in
                    ' Markets, a placeholder is stored: CLOSED with empty runner arrays. Callers
                    ' can then treat it as finished instead of as an error.
                    Case "MarketDoesNotExist"

                        For i = 0 To resp2.Markets.Length - 1
                            Pos = -1
                            For m = 0 To BqmarketId.Length - 1
                                If BqmarketId(m) = resp2.Markets(i).Id Then
                                    Pos = m
                                    Exit For
                                End If
                            Next m

                            If Pos <> -1 Then
                                bqMarket = New Market
                                bqMarket.marketStatus = MarketStatusEnum.CLOSED
                                Dim marketRunners() As Runner = {}
                                Dim RemMarketRunners() As Runner = {}
                                bqMarket.runners = marketRunners
                                bqMarket.removedRunners = RemMarketRunners
                                respRec(Pos).market = bqMarket
                            End If

                        Next i

                End Select
            End If

        Catch ex As Exception
            ' Slots already filled before the exception keep their market. Only slots still
            ' lacking a market are marked API_ERROR, so partial results survive a failure partway
            ' through.
            For m = 0 To respRec.Length - 1
                If IsNothing(respRec(m).market) Then
                    respRec(m).errorCode = GetMarketErrorEnum.API_ERROR
                End If
            Next m
        End Try

        Return respRec

    End Function


    ''' <summary>
    ''' Follows the same steps as getMarketsBetdaq and calls the same getBetdaqMarketsInformation
    ''' and getBetdaqMetaData. For the same ids and responses it therefore produces identical
    ''' results, and a change to one reader needs the same change in the other to keep them aligned.
    ''' </summary>
    Private Function getMarketsMatchbet(marketId() As String, ausMarket As Boolean, locale As String, timeout As Integer) As GetMarketResp()
        'ausMarket is ignored (used by Betfair method)

        Dim ausPlaceMarket As Boolean

        Dim respRec(marketId.Length - 1) As GetMarketResp

        Dim resp2 As betdaq.GetMarketInformationResponse
        Dim runners() As Runner
        Dim removedRunners() As Runner
        Dim bqMarket As Market
        Dim Pos As Integer
        Dim m As Integer
        Dim i As Integer
        Dim j As Integer
        Dim k As Integer
        Dim metadataMarket As Hashtable

        Dim q As Integer
        Dim inst As String
        Dim numb As String


        Dim key As String


        For i = 0 To marketId.Length - 1
            respRec(i) = New GetMarketResp
        Next i


        Try

            Dim BqmarketId() As Long
            ReDim BqmarketId(marketId.Length - 1)

            For m = 0 To marketId.Length - 1

                BqmarketId(m) = Val(marketId(m))
            Next m

            ' A Nothing response marks every slot API_ERROR below, exactly as in getMarketsBetdaq.
            resp2 = getBetdaqMarketsInformation(BqmarketId, timeout)

            If IsNothing(resp2) Then
                'API error
                For m = 0 To respRec.Length - 1
                    respRec(m).errorCode = GetMarketErrorEnum.API_ERROR
                Next m
            End If

            If Not IsNothing(resp2) Then


                'Interpret Betdaq response
                Select Case resp2.ReturnStatus.Description

                    Case "Success"

                        ' Returned markets are matched to requested ids by linear search. For a
                        ' duplicated requested id, only its first position is filled.
                        For i = 0 To resp2.Markets.Length - 1
                            Pos = -1
                            For m = 0 To BqmarketId.Length - 1
                                If BqmarketId(m) = resp2.Markets(i).Id Then
                                    Pos = m
                                    Exit For
                                End If
                            Next m

                            If Pos <> -1 Then

                                bqMarket = New Market

                                ' As in getMarketsBetdaq, this flag only affects the metadata
                                ' lookup. bspMarket is decided separately from RaceGrade and the
                                ' winner count.
                                If resp2.Markets(i).Name = "Place Market" And Not IsNothing(resp2.Markets(i).RaceGrade) Then
                                    ausPlaceMarket = True
                                Else
                                    ausPlaceMarket = False
                                End If

                                metadataMarket = getBetdaqMetaData(CStr(resp2.Markets(i).Id), ausPlaceMarket, locale, resp2)


                                ' A Nothing RaceGrade compares equal to "", so an ungraded market
                                ' is never marked bspMarket.
                                If resp2.Markets(i).RaceGrade <> "" And resp2.Markets(i).NumberOfWinningSelections = 1 Then
                                    bqMarket.bspMarket = True
                                Else
                                    bqMarket.bspMarket = False
                                End If

                                bqMarket.completeMarketId = resp2.Markets(i).Id.ToString
                                bqMarket.countryISO3 = ""
                                bqMarket.discountAllowed = False
                                bqMarket.eventType = ""
                                bqMarket.eventTypeId = 0
                                bqMarket.hasSilks = False
                                bqMarket.interval = 0
                                bqMarket.licenceId = 0
                                bqMarket.marketBaseRate = 0
                                bqMarket.marketDescription = ""
                                bqMarket.marketDescriptionHasDate = False
                                bqMarket.marketDisplayTime = resp2.Markets(i).StartTime
                                bqMarket.marketId = resp2.Markets(i).Id
                                Select Case resp2.Markets(i).Status
                                    Case 1 'betdaq.TdaqMarketStatus.TdaqMarketStatusInactive
                                        bqMarket.marketStatus = MarketStatusEnum.INACTIVE
                                    Case 2 'betdaq.TdaqMarketStatus.TdaqMarketStatusOpen
                                        bqMarket.marketStatus = MarketStatusEnum.ACTIVE
                                    Case 3 'betdaq.TdaqMarketStatus.TdaqMarketStatusSuspended
                                        bqMarket.marketStatus = MarketStatusEnum.SUSPENDED
                                    Case 4 'betdaq.TdaqMarketStatus.TdaqMarketStatusClosed
                                        bqMarket.marketStatus = MarketStatusEnum.CLOSED
                                    Case 6 'betdaq.TdaqMarketStatus.TdaqMarketStatusSettled
                                        bqMarket.marketStatus = MarketStatusEnum.CLOSED
                                End Select
                                bqMarket.marketTime = resp2.Markets(i).StartTime
                                bqMarket.marketType = MarketTypeEnum.O
                                bqMarket.menuPath = Nothing
                                bqMarket.name = resp2.Markets(i).Name
                                bqMarket.numberOfWinners = resp2.Markets(i).NumberOfWinningSelections
                                bqMarket.parentEventId = 0
                                bqMarket.runnersMayBeAdded = False
                                bqMarket.turnInPlay = resp2.Markets(i).IsInRunningAllowed
                                bqMarket.unit = ""
                                ReDim runners(-1)
                                ReDim removedRunners(-1)


                                j = -1
                                k = -1
                                ' Status 4 separates removed runners from active ones. Active
                                ' runners match metadata by normalised name and removed runners by
                                ' selection id text.
                                For m = 0 To resp2.Markets(i).Selections.Length - 1

                                    If resp2.Markets(i).Selections(m).Status <> 4 Then
                                        j += 1
                                        ReDim Preserve runners(j)
                                        runners(j) = New Runner
                                        runners(j).handicap = 0
                                        runners(j).name = Trim(resp2.Markets(i).Selections(m).Name)

                                        key = normaliseHorseName(runners(j).name)

                                        If metadataMarket.ContainsKey(key) Then
                                            runners(j).metaData = CType(metadataMarket.Item(key), Hashtable)

                                            If runners(j).metaData.ContainsKey("COLOURS_FILENAME") Then
                                                bqMarket.hasSilks = True
                                                inst = runners(j).name
                                                q = InStr(inst, " ")
                                                If q <> 0 Then
                                                    numb = Mid(inst, 1, q - 1)
                                                    If IsNumeric(numb) Then
                                                        ' Add throws on an existing CLOTH_NUMBER_ALPHA key.
                                                        ' The Catch then marks every unfilled slot
                                                        ' API_ERROR.
                                                        runners(j).metaData.Add("CLOTH_NUMBER_ALPHA", numb)
                                                        runners(j).name = Mid(inst, q + 1)
                                                    End If
                                                End If
                                            End If
                                        Else
                                            runners(j).metaData = Nothing
                                        End If

                                        runners(j).selectionId = resp2.Markets(i).Selections(m).Id

                                    Else

                                        'REMOVED RUNNER
                                        k += 1
                                        ReDim Preserve removedRunners(k)

                                        removedRunners(k) = New Runner
                                        removedRunners(k).handicap = 0
                                        removedRunners(k).name = Trim(resp2.Markets(i).Selections(m).Name)


                                        If metadataMarket.ContainsKey(resp2.Markets(i).Selections(m).Id.ToString) Then

                                            removedRunners(k).metaData = CType(metadataMarket.Item(resp2.Markets(i).Selections(m).Id.ToString), Hashtable)


                                            If removedRunners(k).metaData.ContainsKey("COLOURS_FILENAME") Then
                                                bqMarket.hasSilks = True
                                                inst = removedRunners(k).name
                                                q = InStr(inst, " ")
                                                If q <> 0 Then
                                                    numb = Mid(inst, 1, q - 1)
                                                    If IsNumeric(numb) Then
                                                        removedRunners(k).metaData.Add("CLOTH_NUMBER_ALPHA", numb)
                                                        removedRunners(k).name = Mid(inst, q + 1)
                                                    End If
                                                End If
                                            End If
                                        Else
                                            removedRunners(k).metaData = Nothing
                                        End If

                                        removedRunners(k).selectionId = resp2.Markets(i).Selections(m).Id

                                    End If
                                Next m

                                bqMarket.runners = runners
                                bqMarket.removedRunners = removedRunners

                                respRec(Pos).market = bqMarket

                            End If


                        Next i


                    ' Markets echoed with this status get a CLOSED placeholder with empty runner
                    ' arrays, rather than an error code.
                    Case "MarketDoesNotExist"

                        For i = 0 To resp2.Markets.Length - 1
                            Pos = -1
                            For m = 0 To BqmarketId.Length - 1
                                If BqmarketId(m) = resp2.Markets(i).Id Then
                                    Pos = m
                                    Exit For
                                End If
                            Next m

                            If Pos <> -1 Then
                                bqMarket = New Market
                                bqMarket.marketStatus = MarketStatusEnum.CLOSED
                                Dim marketRunners() As Runner = {}
                                Dim RemMarketRunners() As Runner = {}
                                bqMarket.runners = marketRunners
                                bqMarket.removedRunners = RemMarketRunners
                                respRec(Pos).market = bqMarket
                            End If

                        Next i

                End Select
            End If

        Catch ex As Exception
            ' Only slots without a market are marked API_ERROR, so markets built before the
            ' exception are still returned.
            For m = 0 To respRec.Length - 1
                If IsNothing(respRec(m).market) Then
                    respRec(m).errorCode = GetMarketErrorEnum.API_ERROR
                End If
            Next m
        End Try

        Return respRec

    End Function

    ''' <summary>
    ''' Reads the commission the exchange applied to one market, taken from the commissionApplied
    ''' field of the first element of the decoded JSON array. Any failure is reported as API_ERROR
    ''' rather than thrown.
    ''' </summary>
    Public Function getMarketProfitAndLoss(marketId As String, ausMarket As Boolean, timeout As Integer) As GetMarketProfitAndLossResp

        'Return actual commission

        Dim resp As New GetMarketProfitAndLossResp

        Dim URL As String
        Dim Post As String

        Dim jsonRec As ArrayList

        Dim Response As String

        ' The caller's culture is saved first. The thread is then switched to en-US with "." as
        ' the decimal separator and "," as the group separator, so numbers in the request and in
        ' the decoded reply are formatted and read the same way whatever the user's locale. The
        ' Finally block puts the saved culture back on both the success and failure paths.
        Dim oldCI As CultureInfo = Thread.CurrentThread.CurrentCulture
        Thread.CurrentThread.CurrentCulture = New CultureInfo("en-US")
        Thread.CurrentThread.CurrentCulture.NumberFormat.NumberDecimalSeparator = "."
        Thread.CurrentThread.CurrentCulture.NumberFormat.NumberGroupSeparator = ","

        Try

            URL = apiURL

            ' The market id is sent with a "1." prefix. For marketId "234567" the body becomes
            ' {"marketIds":["1.234567"],"netOfCommission":"true"}, with netOfCommission sent as
            ' the string "true".
            Dim includeSP As Byte = 1


            Post = "{""marketIds"":[""" & CStr(includeSP) & "." & marketId & """],""netOfCommission"":""true""}"

            ' The method name is appended to apiURL, so apiURL must end with the path separator.
            Response = doPostData(URL & "listMarketProfitAndLoss/", Post, timeout, True, False, Nothing, "", False)

            ' If the decode returns Nothing, the Else branch reports API_ERROR. An empty array
            ' makes jsonRec(0) throw an index error, which the Catch also turns into API_ERROR.
            jsonRec = JSON.JSON.JsonDecode(Response)

            If Not IsNothing(jsonRec) Then
                ' The "!" operator is a late-bound keyed lookup of "commissionApplied" on the
                ' first array element. A missing key or an unexpected element type raises an
                ' exception, which ends in the Catch branch.
                resp.commissionApplied = jsonRec(0)!commissionApplied
                ' The caller's original id, without the "1." prefix, is echoed back in the
                ' response.
                resp.marketId = marketId
                resp.errorCode = GetMarketProfitAndLossErrorEnum.OK

            Else
                resp.errorCode = GetMarketProfitAndLossErrorEnum.API_ERROR
            End If

        Catch ex As Exception
            resp.errorCode = GetMarketProfitAndLossErrorEnum.API_ERROR
        Finally

            ' The saved culture must be restored here. Otherwise the forced en-US formatting would
            ' stay on the calling thread after this method returns.
            Thread.CurrentThread.CurrentCulture = oldCI

        End Try

        Return resp

    End Function


    ''' <summary>
    ''' Returns the bet with the given id by delegating to an exchange-specific reader. The selector
    ''' is the literal 1, so the call goes to getBetBetfair. On that branch the comInterface
    ''' argument is not forwarded, and False is passed in its place.
    ''' </summary>
    Public Function getBet(betId As String, comInterface As Boolean, getSelecName As Boolean) As GetBetResp

        Dim resp As GetBetResp


        Select Case 1
            Case 1 ' ebExchangePlatform      'Betfair

                resp = getBetBetfair(betId, False, getSelecName) 'Betfair only; irrelevant when using Betdaq & Matchbet


            Case 2 ' ebTradingTechnology    'Betdaq

                ' This branch forwards comInterface and getSelecName unchanged to the Betdaq
                ' reader.
                resp = getBetBetdaq(betId, comInterface, getSelecName)

            Case 3 ' ebTradingTechnology     'Matchbet

                ' This branch forwards both flags unchanged to the Matchbet reader.
                resp = getBetMatchbet(betId, comInterface, getSelecName)

            Case Else

                ' Any selector value outside 1 to 3 yields Nothing, so callers must check for
                ' Nothing before using the result.
                resp = Nothing

        End Select


        Return resp


    End Function

End Class
