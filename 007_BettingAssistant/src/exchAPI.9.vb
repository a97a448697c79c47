Imports System.Runtime.InteropServices
Imports System.Web
Imports System.Net.Http
Imports System.Net.Http.Headers
Imports System.Security.Cryptography.X509Certificates
Imports Newtonsoft
Imports TimeZoneConverter

Imports Betting_Assistant.Constants
Imports ICSharpCode.SharpZipLib

Partial Public Class exchAPI

    ''' <summary>
    ''' Turns the "currentOrders" list into MUBet records, one hashtable per order. Orders whose
    ''' selection key appears in settledSelecIds are skipped. A partly matched order yields two
    ''' records, a matched one and an unmatched one. Returns Nothing when no record is kept or when
    ''' any step throws.
    ''' </summary>
    Private Function extractOrders(bets As Hashtable, settledSelecIds As Hashtable) As MUBet()
        Dim thisOrder As MUBet
        ' The array starts with one placeholder element. The first kept order overwrites index 0
        ' when ReDim Preserve sizes the array to latestOrderIndex 0. While latestOrderIndex is
        ' still -1 the array is never returned.
        Dim thisOrdersArr() As MUBet = {New MUBet}
        Dim latestOrderIndex As Integer = -1

        Try
            Dim ordersArr As ArrayList = bets("currentOrders")

            For idx = 0 To ordersArr.Count - 1

                Dim thisOrderJson As Hashtable = ordersArr(idx)

                Dim ok As Boolean = True

                Dim sizeObj As Hashtable = thisOrderJson("priceSize")
                Dim lapsedStake As Decimal
                Dim cancelledStake As Decimal
                Dim voidedStake As Decimal
                Dim sizeLapsed As Decimal
                Dim sizeRemaining As Decimal
                Dim sizeMatched As Decimal

                ' Reads the same requested stake as sizeObj("size"), through a nested lookup.
                Dim requestedStake As Decimal = thisOrderJson("priceSize")("size")
                cancelledStake = thisOrderJson("sizeCancelled")
                voidedStake = thisOrderJson("sizeVoided")
                sizeLapsed = thisOrderJson("sizeLapsed")
                sizeRemaining = thisOrderJson("sizeRemaining")
                sizeMatched = thisOrderJson("sizeMatched")

                ' Requested size minus the cancelled, voided and lapsed sizes. For example, 10
                ' requested with 2 cancelled and nothing voided or lapsed gives 8. If
                ' sizeRemaining is also 8, nothing has matched and the order is U. If only 5
                ' remain, 3 have matched and the order is MU.
                lapsedStake = requestedStake - cancelledStake - voidedStake - sizeLapsed

                thisOrder = New MUBet
                thisOrder.betId = thisOrderJson("betId")

                ' Any side other than BACK or LAY leaves betType at its default.
                Select Case thisOrderJson("side").ToString()
                    Case "BACK"
                        thisOrder.betType = BetTypeEnum.B
                    Case "LAY"
                        thisOrder.betType = BetTypeEnum.L
                End Select

                thisOrder.bspLiability = thisOrderJson("bspLiability")
                thisOrder.handicap = thisOrderJson("handicap")
                ' Mid is 1-based, so this keeps the market id from its third character onward;
                ' "1.234" becomes "234".
                thisOrder.marketId = Mid(thisOrderJson("marketId"), 3)
                thisOrder.selectionId = thisOrderJson("selectionId")
                ' orderSeq is only filled when the reference parses as a number, so text
                ' references are ignored.
                If thisOrderJson.ContainsKey("customerOrderRef") AndAlso IsNumeric(thisOrderJson("customerOrderRef")) Then thisOrder.orderSeq = thisOrderJson("customerOrderRef")
                If thisOrderJson.ContainsKey("customerStrategyRef") Then thisOrder.customerRef = thisOrderJson("customerStrategyRef")


                ' The key is the selection id, an underscore, then the handicap, and it must match
                ' the key format the caller used to build settledSelecIds. A Nothing table
                ' disables this filter entirely.
                If Not IsNothing(settledSelecIds) AndAlso settledSelecIds.ContainsKey(thisOrder.selectionId & "_" & thisOrder.handicap) Then
                    ok = False
                End If

                If ok Then
                    thisOrder.placedDate = thisOrderJson("placedDate")
                    ' Only LIMIT orders take their persistence and status from the JSON. A status
                    ' other than the two handled leaves betStatus at its default value.
                    Select Case thisOrderJson("orderType").ToString()
                        Case "LIMIT"
                            Select Case thisOrderJson("persistenceType").ToString()
                                Case "LAPSE"
                                    thisOrder.betCategoryType = BetCategoryTypeEnum.E
                                    thisOrder.betPersistenceType = BetPersistenceTypeEnum.NONE
                                Case "PERSIST"
                                    thisOrder.betCategoryType = BetCategoryTypeEnum.E
                                    thisOrder.betPersistenceType = BetPersistenceTypeEnum.IP
                                Case "MARKET_ON_CLOSE"
                                    thisOrder.betCategoryType = BetCategoryTypeEnum.E
                                    thisOrder.betPersistenceType = BetPersistenceTypeEnum.SP
                            End Select

                            Select Case thisOrderJson("status").ToString
                                Case "EXECUTABLE"
                                    If lapsedStake = sizeRemaining Then
                                        thisOrder.betStatus = BetStatusEnum.U
                                    Else
                                        thisOrder.betStatus = BetStatusEnum.MU
                                    End If
                                Case "EXECUTION_COMPLETE"
                                    thisOrder.betStatus = BetStatusEnum.M
                            End Select
                        ' On-close orders get their status purely from lapsedStake: zero means U,
                        ' anything else means M. This test differs from the LIMIT test, which
                        ' compares against sizeRemaining.
                        Case "LIMIT_ON_CLOSE"
                            thisOrder.betCategoryType = BetCategoryTypeEnum.L
                            thisOrder.betPersistenceType = BetPersistenceTypeEnum.NONE
                            If lapsedStake = 0 Then
                                thisOrder.betStatus = BetStatusEnum.U
                            Else
                                thisOrder.betStatus = BetStatusEnum.M
                            End If
                        Case "MARKET_ON_CLOSE"
                            thisOrder.betCategoryType = BetCategoryTypeEnum.M
                            thisOrder.betPersistenceType = BetPersistenceTypeEnum.NONE
                            If lapsedStake = 0 Then
                                thisOrder.betStatus = BetStatusEnum.U
                            Else
                                thisOrder.betStatus = BetStatusEnum.M
                            End If
                    End Select

                    ' For M records, size and requestedSize are both the matched amount, priced at
                    ' the average matched price. U records use the requested price and the
                    ' remaining size. The final branch covers MU, and any status left unset, as
                    ' the matched portion, but keeps the full requested stake as requestedSize.
                    If thisOrder.betStatus = BetStatusEnum.M Then
                        thisOrder.price = thisOrderJson("averagePriceMatched")
                        thisOrder.size = sizeMatched
                        thisOrder.matchedDate = thisOrderJson("matchedDate")
                        thisOrder.sizeMatched = sizeMatched
                        thisOrder.matchedPortionDate = thisOrder.matchedDate

                        thisOrder.requestedPrice = sizeObj("price")
                        thisOrder.requestedSize = sizeMatched


                    ElseIf thisOrder.betStatus = BetStatusEnum.U Then
                        thisOrder.price = sizeObj("price")

                        thisOrder.size = sizeRemaining
                        thisOrder.sizeMatched = 0
                        thisOrder.matchedDate = Nothing
                        thisOrder.matchedPortionDate = Nothing

                        thisOrder.requestedPrice = sizeObj("price")
                        thisOrder.requestedSize = sizeRemaining

                    Else

                        thisOrder.price = thisOrderJson("averagePriceMatched")
                        thisOrder.size = sizeMatched
                        thisOrder.sizeMatched = sizeMatched
                        thisOrder.matchedDate = thisOrderJson("matchedDate")
                        thisOrder.matchedPortionDate = thisOrder.matchedDate

                        thisOrder.requestedPrice = sizeObj("price")
                        thisOrder.requestedSize = requestedStake
                    End If

                    ' Zero-sized exchange (E) records are dropped. Limit- and market-on-close
                    ' records are kept even at size zero. Or does not short-circuit, so both sides
                    ' are always evaluated.
                    If thisOrder.size <> 0 Or thisOrder.betCategoryType <> BetCategoryTypeEnum.E Then
                        latestOrderIndex = latestOrderIndex + 1
                        ' The array grows by exactly one slot per kept record, so its length
                        ' always equals latestOrderIndex + 1.
                        ReDim Preserve thisOrdersArr(latestOrderIndex)
                        thisOrdersArr(latestOrderIndex) = thisOrder
                    End If

                    ' The MU record already stored above is relabelled as matched. A second record
                    ' is then built for the unmatched remainder, sharing the same betId, so one
                    ' exchange order can appear twice in the result.
                    If thisOrder.betStatus = BetStatusEnum.MU Then
                        thisOrder.betStatus = BetStatusEnum.M

                        Dim unmatchedOrder As New MUBet
                        unmatchedOrder.betCategoryType = thisOrder.betCategoryType
                        unmatchedOrder.betId = thisOrder.betId
                        unmatchedOrder.betPersistenceType = thisOrder.betPersistenceType
                        unmatchedOrder.betStatus = BetStatusEnum.U
                        unmatchedOrder.betType = thisOrder.betType
                        unmatchedOrder.bspLiability = thisOrder.bspLiability
                        unmatchedOrder.handicap = thisOrder.handicap
                        unmatchedOrder.marketId = thisOrder.marketId
                        unmatchedOrder.matchedDate = Nothing
                        unmatchedOrder.placedDate = thisOrder.placedDate
                        ' The remainder is priced at the requested price and sized by
                        ' sizeRemaining. Its requestedSize is the full original stake.
                        unmatchedOrder.price = sizeObj("price")
                        unmatchedOrder.selectionId = thisOrder.selectionId
                        unmatchedOrder.customerRef = thisOrder.customerRef
                        unmatchedOrder.size = sizeRemaining
                        unmatchedOrder.requestedPrice = sizeObj("price")
                        unmatchedOrder.requestedSize = requestedStake
                        ' The unmatched record keeps the matched size and matched date of its
                        ' sibling, so the partial match stays visible from either record.
                        unmatchedOrder.sizeMatched = thisOrder.sizeMatched
                        unmatchedOrder.matchedPortionDate = thisOrder.matchedPortionDate

                        ' The same keep rule as for the matched part applies, so an exchange
                        ' remainder of zero is not added.
                        If unmatchedOrder.size <> 0 Or unmatchedOrder.betCategoryType <> BetCategoryTypeEnum.E Then
                            latestOrderIndex = latestOrderIndex + 1
                            ReDim Preserve thisOrdersArr(latestOrderIndex)
                            thisOrdersArr(latestOrderIndex) = unmatchedOrder
                        End If

                    End If

                End If


            Next
            ' Callers must handle Nothing as well as an array, since an empty or fully filtered
            ' list produces Nothing rather than an empty array.
            If latestOrderIndex >= 0 Then
                Return thisOrdersArr
            End If
            Return Nothing

        Catch ex As Exception
            ' Logs the exception and then betsJsonText, then falls through to return Nothing, so a
            ' single malformed order discards the whole batch.
            logDiagnostic(Nothing, "Error exracting orders: " & ex.ToString, Nothing)
            logDiagnostic(Nothing, betsJsonText, Nothing)
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Builds one MUBet per entry of the "clearedOrders" list. It does no settlement filtering and
    ''' no matched/unmatched split. Empty results and errors both return Nothing.
    ''' </summary>
    Private Function extractSettledOrders(bets As Hashtable) As MUBet()
        Dim thisOrder As MUBet
        ' This uses the same placeholder-array pattern as extractOrders: index 0 is overwritten by
        ' the first kept record.
        Dim thisOrdersArr() As MUBet = {New MUBet}
        Dim latestOrderIndex As Integer = -1
        Try
            Dim ordersArr As ArrayList = bets("clearedOrders")
            For idx = 0 To ordersArr.Count - 1
                Dim thisOrderJson As Hashtable = ordersArr(idx)
                thisOrder = New MUBet
                thisOrder.betId = thisOrderJson("betId")
                Select Case thisOrderJson("side").ToString()
                    Case "BACK"
                        thisOrder.betType = BetTypeEnum.B
                    Case "LAY"
                        thisOrder.betType = BetTypeEnum.L
                End Select
                ' Settled records always carry a zero BSP liability rather than a value from the
                ' JSON.
                thisOrder.bspLiability = New Nullable(Of Double)(0)
                thisOrder.handicap = thisOrderJson("handicap")
                thisOrder.marketId = Mid(thisOrderJson("marketId"), 3)
                thisOrder.selectionId = thisOrderJson("selectionId")
                ' The runner name is only read when itemDescription exists and itemDescription
                ' itself contains runnerDesc. Otherwise selectionName is left unset.
                If thisOrderJson.ContainsKey("itemDescription") AndAlso thisOrderJson("itemDescription").ContainsKey("runnerDesc") Then thisOrder.selectionName = thisOrderJson("itemDescription")("runnerDesc")

                If thisOrderJson.ContainsKey("customerOrderRef") AndAlso IsNumeric(thisOrderJson("customerOrderRef")) Then thisOrder.orderSeq = thisOrderJson("customerOrderRef")
                If thisOrderJson.ContainsKey("customerStrategyRef") Then thisOrder.customerRef = thisOrderJson("customerStrategyRef")

                ' Here category and persistence are mapped independently, so persistence is set
                ' for every order type. In extractOrders, persistence is only set for LIMIT
                ' orders.
                Select Case thisOrderJson("orderType").ToString()
                    Case "LIMIT"
                        thisOrder.betCategoryType = BetCategoryTypeEnum.E
                    Case "LIMIT_ON_CLOSE"
                        thisOrder.betCategoryType = BetCategoryTypeEnum.L
                    Case "MARKET_ON_CLOSE"
                        thisOrder.betCategoryType = BetCategoryTypeEnum.M
                End Select
                Select Case thisOrderJson("persistenceType").ToString()
                    Case "LAPSE"
                        thisOrder.betPersistenceType = BetPersistenceTypeEnum.NONE
                    Case "PERSIST"
                        thisOrder.betPersistenceType = BetPersistenceTypeEnum.IP
                    Case "MARKET_ON_CLOSE"
                        thisOrder.betPersistenceType = BetPersistenceTypeEnum.SP
                End Select
                thisOrder.placedDate = thisOrderJson("placedDate")
                thisOrder.price = thisOrderJson("priceMatched")
                ' size and requestedSize are both the settled size, so the requested stake is not
                ' kept for cleared orders. Only the prices differ: matched against requested.
                thisOrder.size = thisOrderJson("sizeSettled")
                thisOrder.requestedPrice = thisOrderJson("priceRequested")
                thisOrder.requestedSize = thisOrderJson("sizeSettled")
                thisOrder.matchedDate = thisOrderJson("lastMatchedDate")
                thisOrder.betOutcome = thisOrderJson("betOutcome")
                thisOrder.profit = thisOrderJson("profit")
                ' The same keep rule as extractOrders applies: zero-sized exchange records are
                ' dropped.
                If thisOrder.size <> 0 Or thisOrder.betCategoryType <> BetCategoryTypeEnum.E Then
                    latestOrderIndex = latestOrderIndex + 1
                    ReDim Preserve thisOrdersArr(latestOrderIndex)
                    thisOrdersArr(latestOrderIndex) = thisOrder
                End If
            Next
            ' Returns Nothing when no entry passes the size filter or the list is empty.
            If latestOrderIndex >= 0 Then
                Return thisOrdersArr
            End If
            Return Nothing

        Catch ex As Exception
            ' The failure is logged with the same message text as in extractOrders, so the log
            ' alone does not show which method failed.
            logDiagnostic(Nothing, "Error exracting orders: " & ex.ToString, Nothing)
            logDiagnostic(Nothing, betsJsonText, Nothing)
        End Try
        Return Nothing
    End Function


End Class
