' Turns one streamed market snapshot, held as nested Hashtables and ArrayLists, into a single
' price string made of "~", ":" and "|" delimited fields. It also fills a separate traded-volume
' string and records settled runners in a caller-supplied table, both through parameters. Money
' amounts are scaled by a rate looked up in currencies for the session currency, while prices stay
' unscaled. Runners are walked in market-definition order, and each runner's live data is matched
' by an "id_hc" key.
#Region "Imports"
Imports System
Imports System.Text
Imports System.Web
Imports System.Collections
Imports System.Security.Cryptography.X509Certificates
Imports System.Net.Http
Imports System.Net.Security
Imports System.Net.Http.Headers
Imports BFAPPLOGIN
Imports System.Diagnostics
Imports Newtonsoft.Json
#End Region
#Region "IC Session"
Partial Public Class PricesStream
    ''' <summary>
    ''' Rates keyed by currency code; when this is Nothing or lacks the session currency, amounts
    ''' are left unscaled (rate 1).
    ''' </summary>
    Private currencies As Hashtable
    ''' <summary>
    ''' When True, the third runner in the definition (index 2) is forced to REMOVED, so it is
    ''' reported as a non-runner.
    ''' </summary>
    Private simulateNonRunner As Boolean
    ''' <summary>
    ''' When True, the runner list is swapped for an empty one, so only the header is returned.
    ''' </summary>
    Private test As Boolean

    ''' <summary>
    ''' Builds the header first, then appends one section per ACTIVE runner while collecting
    ''' non-runners and settled runners. The last step swaps the collected non-runners into the
    ''' header placeholder. inPlayStatus and suspendStatus are set before the runner loop, but
    ''' tradedVolStr is only assigned if the loop completes.
    ''' </summary>
    Public Function getPricesStringForHistoric(ByVal market As Hashtable, ByVal marketId As String, ByRef tradedVolStr As String, ByVal settledSelecIds As Hashtable, ByRef inPlayStatus As Boolean, ByRef suspendStatus As Boolean) As String
        Dim sw As New Stopwatch
        Dim stringToReturn As New System.Text.StringBuilder
        Dim sbVolStr As New System.Text.StringBuilder
        Try
            sw.Reset()
            sw.Start()
            stringToReturn.Clear()
            sbVolStr.Clear()
            Dim conversionRate As Double
            ' GBP is the base currency. Any other currency found in the table multiplies sizes and
            ' volumes; for example, a rate of 1.2 turns a tv of 100 into 120.
            If sessionCurrency = "GBP" Or IsNothing(currencies) Then
                conversionRate = 1
            Else
                If currencies.ContainsKey(sessionCurrency) Then
                    conversionRate = currencies.Item(sessionCurrency)
                Else
                    conversionRate = 1
                End If
            End If

            ' If market is Nothing, an empty string is returned and none of the ByRef arguments
            ' are touched.
            If Not IsNothing(market) And Not conversionRate = 0 Then 'check if conversionRate = 0 to avoid divide by zero error
                Dim selecInt As Integer
                Dim indivSelection As Hashtable
                Dim runnersA As ArrayList
                Dim runnersH As Hashtable
                Dim hc As String
                Dim invalidOfferCount As Integer
                ' Starts at -1 so that the first runner in the definition gets index 0; every
                ' runner consumes an index, whatever its status.
                selecInt = -1
                Dim nonRunners As String
                Dim country As String
                nonRunners = ""
                Dim runnerEx As Hashtable
                Dim lastPriceTraded As String
                Dim handicap As String
                Dim spfP As Decimal
                Dim spnP As Decimal
                Dim bspP As Decimal
                Dim bspPStr As String
                Dim spBack As String
                Dim spLay As String
                Dim spPrice As Double
                Dim runnerBa As ArrayList
                Dim runnerLa As ArrayList
                Dim key As String
                'build up prices string
                Dim marketDefE As Hashtable
                Dim marketStatus As String
                Dim marketBetDelay As Integer
                Dim orderedOffers As ArrayList = New ArrayList
                Dim sorter As streamOfferComparer = New streamOfferComparer
                Dim runnerStatus As String
                Dim selectionId As String
                Dim runnerLadder As ArrayList
                Dim offer As ArrayList
                Dim blankDE As DictionaryEntry
                Dim backEF As DictionaryEntry
                Dim layEF As DictionaryEntry
                Dim strikeT As Decimal
                Dim offerArray As ArrayList
                Dim strikeBA As ArrayList
                Dim strikeLA As ArrayList
                Dim numOffersB As Integer
                Dim numOffersL As Integer
                marketDefE = market.Item("marketDefinition")
                marketStatus = marketDefE.Item("status")
                ' OPEN is reported as ACTIVE, and suspendStatus is tested against the renamed
                ' value.
                If marketStatus = "OPEN" Then
                    marketStatus = "ACTIVE"
                End If
                marketBetDelay = marketDefE.Item("betDelay")
                ' An in-play market with no delay is reported with a delay of -1, which keeps it
                ' distinct from a pre-play market's 0.
                If marketDefE.Item("inPlay") And marketBetDelay = 0 Then
                    marketBetDelay = -1
                End If
                inPlayStatus = marketDefE.Item("inPlay")
                suspendStatus = marketStatus = "SUSPENDED"
                ' Header example: "1.23~GBP~ACTIVE~5~1~H~false~100~0~[NON_RUNNERS]~N". The
                ' placeholder is only filled after the loop has gathered every removed runner.
                stringToReturn.Append(marketId).Append("~").Append(sessionCurrency).Append("~").Append(marketStatus).Append("~").Append(CStr(marketBetDelay)).Append("~").Append(marketDefE.Item("numberOfWinners")).Append("~H~false~").Append(marketDefE.Item("version")).Append("~0~[NON_RUNNERS]~N")
                invalidOfferCount = 0
                ' The definition list fixes the output order and indices, while the live runner
                ' table supplies prices and is keyed "selectionId_hc".
                runnersA = marketDefE.Item("runners")
                runnersH = market.Item("runners")
                If test = True Then runnersA = New ArrayList 'for test
                For Each runnerE As Hashtable In runnersA
                    selecInt = selecInt + 1
                    selectionId = runnerE.Item("id").ToString
                    If Not IsNothing(runnerE.Item("hc")) Then
                        hc = runnerE.Item("hc").ToString
                    Else
                        hc = "0"
                    End If
                    ' A runner missing from the live table is marked REMOVED inside the caller's
                    ' own market definition, so the change persists for later calls.
                    If runnersH.ContainsKey(selectionId & "_" & hc) Then
                        runnerEx = runnersH.Item(selectionId & "_" & hc)
                    Else
                        runnerEx = Nothing
                        runnerE.Item("status") = "REMOVED"
                    End If
                    If simulateNonRunner = True And selecInt = 2 Then
                        runnerE.Item("status") = "REMOVED"
                    End If
                    ' Statuses other than ACTIVE, REMOVED, WINNER and LOSER produce no output.
                    runnerStatus = runnerE.Item("status").ToString
                    Select Case runnerStatus
                        Case "ACTIVE"
                            'handle back and lay
                            lastPriceTraded = runnerEx.Item("ltp")
                            ' A last traded price of zero is written as an empty field.
                            If lastPriceTraded = "0" Then lastPriceTraded = ""
                            spfP = Math.Round(getVal(runnerEx.Item("spf")), 2)
                            spnP = Math.Round(getVal(runnerEx.Item("spn")), 2)
                            If runnerEx.ContainsKey("bsp") Then
                                bspP = Math.Round(getVal(runnerEx.Item("bsp")), 2)
                                bspPStr = bspP.ToString
                            Else
                                bspP = 0
                                bspPStr = ""
                            End If
                            ' Starting-price back and lay sizes are only read when a nonzero bsp
                            ' exists; otherwise both are "0".
                            If Not bspP = 0 Then
                                If runnerEx.Item("spb").count > 0 Then
                                    offerArray = New ArrayList
                                    For Each srvrO As DictionaryEntry In runnerEx.Item("spb")
                                        offerArray.Add(srvrO.Value)
                                    Next
                                    ' The spb entries are ordered by streamOfferComparer, and the
                                    ' size (element 1) of the first one is taken and scaled by the
                                    ' rate.
                                    offerArray.Sort(sorter)
                                    spPrice = Convert.ToDouble((getVal(offerArray(0)(1)))) * conversionRate
                                    spBack = spPrice.ToString
                                Else
                                    spBack = "0"
                                    invalidOfferCount += 1
                                End If
                                If runnerEx.Item("spl").count > 0 Then
                                    offerArray = New ArrayList
                                    For Each srvrO As DictionaryEntry In runnerEx.Item("spl")
                                        offerArray.Add(srvrO.Value)
                                    Next
                                    offerArray.Sort(sorter)
                                    spPrice = Convert.ToDouble((getVal(offerArray(0)(1)))) * conversionRate
                                    spLay = spPrice.ToString
                                Else
                                    spLay = "0"
                                    invalidOfferCount += 1
                                End If
                            Else
                                spBack = "0"
                                spLay = "0"
                            End If
                            ' Runner fields: id, index, scaled traded volume, last traded price,
                            ' handicap, adjustment factor, sort priority, spf, spn, bsp.
                            stringToReturn.Append(":").Append(selectionId).Append("~").Append(selecInt).Append("~").Append(runnerEx.Item("tv") * conversionRate).Append("~").Append(lastPriceTraded).Append("~").Append(hc).Append("~").Append(runnerE.Item("adjustmentFactor")).Append("~").Append(runnerE.Item("sortPriority")).Append("~").Append(spfP.ToString).Append("~").Append(spnP.ToString).Append("~").Append(bspPStr)
                            runnerBa = runnerEx.Item("toBack")
                            runnerLa = runnerEx.Item("toLay")
                            stringToReturn.Append("|")
                            numOffersB = 0
                            ' At most the top three back levels are used. A level with a zero
                            ' price is skipped without advancing numOffersB, so positions stay
                            ' consecutive; for example, [[2.5,10],[0,0],[2.4,5]] gives
                            ' "2.5~10~L~1~2.4~5~L~2~".
                            For j = 0 To 2
                                If runnerBa.Count >= j + 1 Then
                                    offerArray = runnerBa.Item(j)
                                    If Not offerArray.Item(0) = 0 Then
                                        strikeT = offerArray.Item(0)
                                        strikeBA = New ArrayList
                                        strikeBA.Add(strikeT)
                                        ' Only the size is converted and rounded to 2 decimals;
                                        ' the price is kept as received.
                                        strikeBA.Add(CDec(Math.Round(offerArray.Item(1) * conversionRate, 2)))
                                        numOffersB = numOffersB + 1
                                        stringToReturn.Append(CStr(strikeBA.Item(0))).Append("~").Append(CStr(strikeBA.Item(1))).Append("~").Append("L").Append("~").Append(numOffersB.ToString).Append("~")
                                    End If
                                End If
                            Next

                            stringToReturn.Append("|")
                            numOffersL = 0
                            ' The lay ladder gets the same three-level treatment, with entries
                            ' tagged "B".
                            For j = 0 To 2
                                If runnerLa.Count >= j + 1 Then
                                    offerArray = runnerLa.Item(j)
                                    If Not offerArray.Item(0) = 0 Then
                                        strikeT = offerArray.Item(0)
                                        strikeLA = New ArrayList
                                        strikeLA.Add(strikeT)
                                        strikeLA.Add(CDec(Math.Round(offerArray.Item(1) * conversionRate, 2)))
                                        numOffersL = numOffersL + 1
                                        stringToReturn.Append(CStr(strikeLA.Item(0))).Append("~").Append(CStr(strikeLA.Item(1))).Append("~").Append("B").Append("~").Append(numOffersL.ToString).Append("~")
                                    End If
                                End If
                            Next

                            ' Both conditions are always evaluated, because And does not
                            ' short-circuit, so "traded" must exist for every ACTIVE runner.
                            If runnerEx.Item("traded").count > 0 And My.Settings.includeHistoricTradedVolume Then
                                Dim tradedArray As ArrayList
                                tradedArray = runnerEx.Item("traded")
                                ' Per-runner volume header: id, a literal 0, bsp, SP back size, SP
                                ' lay size. It is followed by one "|price~scaledSize" entry per
                                ' traded level.
                                sbVolStr.Append(":").Append(selectionId).Append("~").Append("0").Append("~").Append(bspPStr).Append("~").Append(spBack).Append("~").Append(spLay)
                                For Each offerArray In tradedArray
                                    sbVolStr.Append("|").Append(offerArray.Item(0)).Append("~").Append(Math.Round(offerArray.Item(1) * conversionRate, 2))
                                Next

                            End If

                        Case "REMOVED"
                            ' A key that is present but holds Nothing yields an empty handicap
                            ' here, whereas the earlier lookup gave "0".
                            If runnerE.ContainsKey("hc") Then
                                hc = CStr(runnerE.Item("hc"))
                            Else
                                hc = "0"
                            End If
                            ' Appends "id_hc,HH.mm,adjustmentFactor;". Characters 12 to 16 of a
                            ' timestamp shaped "yyyy-MM-ddTHH:mm:ss" are the hour and minute, and
                            ' the colon becomes a dot.
                            nonRunners = nonRunners & selectionId & "_" & hc & "," & Replace(Mid(runnerE.Item("removalDate"), 12, 5), ":", ".") & "," & runnerE.Item("adjustmentFactor") & ";"

                        Case "WINNER", "LOSER"
                            If runnerE.ContainsKey("hc") Then
                                hc = runnerE.Item("hc").ToString
                            Else
                                hc = "0"
                            End If
                            ' Each settled runner is added once, with its status appended to the
                            ' value, such as "123_0_WINNER". Later calls do not overwrite an entry
                            ' that already exists.
                            If Not settledSelecIds.ContainsKey(selectionId & "_" & hc) Then
                                settledSelecIds.Add(selectionId & "_" & hc, selectionId & "_" & hc & "_" & runnerE.Item("status").ToString)
                            End If
                    End Select

                Next

                ' If there are no removed runners, the placeholder becomes empty, which leaves
                ' "~0~~N" in the header.
                stringToReturn.Replace("[NON_RUNNERS]", nonRunners)
                tradedVolStr = sbVolStr.ToString
            End If


        Catch ex As Exception
            ' After an exception, whatever had been appended so far is still returned, and
            ' tradedVolStr keeps its previous value.
            logDiagnostic(Nothing, ex.ToString, Nothing)
        End Try
        sw.Stop()
        Return stringToReturn.ToString

    End Function

End Class

#End Region
