' Submits a batch of changes to exchange bets as one JSON request and turns the reply into an
' UpdateBetsResp. The first order in the batch chooses one of four operations for every order:
' replace for a price change, update for a persistence change, cancel for a size reduction, or
' place for a size increase. The JSON body is built by string concatenation. It is then sent
' either to doPostData at apiURL plus the method name or to the matching bfOrderTestStream method,
' depending on the bet ids. The top-level and per-instruction statuses in the reply are mapped
' onto the result enums, and the shared stopWatch and responseTime fields record how long the call
' took.
Imports Microsoft.VisualBasic.FileIO
Imports System.Threading
Imports Microsoft.Web.WebView2.Core
Imports Microsoft.Web.WebView2.WinForms
Imports System.Net.Http
Imports System.Net.Http.Headers
Imports Newtonsoft.Json.Linq

Partial Public Class exchAPI

    ''' <summary>
    ''' tb may be Nothing. When it is, the replay speed stays at 1 and the tick offset stays at 0
    ''' for the bfOrderTestStream calls. historicCallBack is only forwarded to the bfOrderTestStream
    ''' replace and place calls.
    ''' </summary>
    Private Function updateOrdersBetfair(marketId As String, ausMarket As Boolean, orders() As UpdateBets, timeout As Integer, tb As betfairTabPage, Optional historicCallBack As BetCallBack = Nothing) As UpdateBetsResp
        Dim REQ_ID As Integer
        Dim loginError As Boolean
        ' The caller's culture is saved here and put back in the Finally block, whether the call
        ' succeeds or fails.
        Dim currentCultureInfo As Globalization.CultureInfo = Threading.Thread.CurrentThread.CurrentCulture
        ' Numbers are concatenated straight into the JSON body. Forcing en-US with a dot separator
        ' makes a price of 2.5 appear as 2.5 rather than 2,5, which a comma-decimal culture would
        ' produce.
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("en-US")
        Threading.Thread.CurrentThread.CurrentCulture.NumberFormat.NumberDecimalSeparator = "."
        Threading.Thread.CurrentThread.CurrentCulture.NumberFormat.NumberGroupSeparator = ","
        Dim reqParameters As String = ""
        Dim repsonse As String = ""
        Dim ordCount As Integer
        Dim newOrder As UpdateBets
        Dim result As UpdateBetsResp = New UpdateBetsResp()
        Dim resp, betId

        ' This is the persistence string for updateOrders. An order whose type matches none of the
        ' three cases reuses the value from the previous order, or LAPSE for the first order.
        Dim updateCmd As String = "LAPSE"

        Dim apiMethod As String = ""
        Dim url As String
        Dim market_no As Byte

        Dim testBfTicksAwayFromBest As Integer


        Dim marketIsLive As Boolean = False

        ' This default applies only when tb is Nothing. It is passed to updateTestBet for replaced
        ' orders.
        Dim historicReplaySpeed As Decimal = 1D

        Try

            If Not IsNothing(tb) Then
                historicReplaySpeed = tb.historicReplaySpeed

                testBfTicksAwayFromBest = getVal(tb.inPlayDelay)
            End If

            ' Every order is checked before any request is built, so a single zero betId rejects
            ' the whole batch. The thrown exception reaches the outer Catch, which logs it and
            ' returns API_ERROR.
            For ordCount = 0 To orders.Length - 1
                If orders(ordCount).betId = 0 Then
                    logDiagnostic(Nothing, "updateOrder error. At least one betId is zero.", Nothing)
                    Throw New Exception("At least one betId is zero.")
                End If
            Next


            url = apiURL
            ' The request's marketId is written as this number, a dot, then the marketId argument.
            ' For example, marketId 123 becomes "1.123".
            market_no = 1
            ' The result starts as OK. A top-level error code that the final Select Case does not
            ' recognise leaves it as OK.
            result.errorCode = UpdateBetsErrorEnum.OK



            ' Only orders(0) is inspected, so the first order's changes decide the operation for
            ' the whole batch. An empty orders array throws here and ends in the outer Catch with
            ' API_ERROR.
            Dim needReplace As Nullable(Of Boolean) = orders(0).newPrice <> orders(0).oldPrice
            needReplace = orders(0).oldBetPersistenceType <> orders(0).newBetPersistenceType Or needReplace

            ' This branch is taken when the price or the persistence type differs. Otherwise the
            ' choice depends only on the sizes.
            If needReplace Then
                apiMethod = "replaceOrders"
                reqParameters = "{""marketId"":""" & market_no & "." & marketId & """,""instructions"":["

                needReplace = orders(0).newPrice <> orders(0).oldPrice
                ' replaceOrders is chosen only when the price changed and the persistence stayed
                ' the same. If both changed, updateOrders is used and the new price is not sent.
                needReplace = (orders(0).oldBetPersistenceType = orders(0).newBetPersistenceType) And needReplace
                If needReplace Then
                    For ordCount = 0 To orders.Length - 1
                        newOrder = orders(ordCount)
                        ' Any order whose betId is at or below 99000000 sends the whole batch to
                        ' bfOrderTestStream instead of doPostData. The same check is repeated in
                        ' each of the four building loops.
                        If newOrder.betId <= 99000000 Then marketIsLive = True
                        If ordCount = 0 Then
                            reqParameters &= "{"
                        Else
                            reqParameters &= ",{"
                        End If
                        ' betId is written as a JSON string while newPrice is written as a bare
                        ' number, each one formatted by the culture forced above.
                        reqParameters &= """betId"":""" & newOrder.betId & ""","
                        reqParameters &= """newPrice"":" & newOrder.newPrice & "}"
                    Next
                Else
                    apiMethod = "updateOrders"
                    For ordCount = 0 To orders.Length - 1
                        newOrder = orders(ordCount)
                        If newOrder.betId <= 99000000 Then marketIsLive = True
                        If ordCount = 0 Then
                            reqParameters &= "{"
                        Else
                            reqParameters &= ",{"
                        End If
                        reqParameters &= """betId"":""" & newOrder.betId & ""","
                        Select Case newOrder.newBetPersistenceType
                            Case = BetPersistenceTypeEnum.IP
                                updateCmd = "PERSIST"
                            Case = BetPersistenceTypeEnum.NONE
                                updateCmd = "LAPSE"
                            Case = BetPersistenceTypeEnum.SP
                                updateCmd = "MARKET_ON_CLOSE"
                        End Select
                        ' This emits one instruction per bet, each carrying only betId and
                        ' newPersistenceType.
                        reqParameters &= """newPersistenceType"":""" & updateCmd & """}"
                    Next
                End If
                reqParameters &= "]}"
            Else
                ' A smaller new size means a cancellation of the difference. For example, oldSize
                ' 10 and newSize 4 give a sizeReduction of 6. Equal sizes, like a larger new size,
                ' fall through to placeOrders.
                If orders(0).oldSize > orders(0).newSize Then
                    apiMethod = "cancelOrders"
                    reqParameters = "{""marketId"":""" & market_no & "." & marketId & """,""instructions"":["

                    For ordCount = 0 To orders.Length - 1
                        newOrder = orders(ordCount)
                        If newOrder.betId <= 99000000 Then marketIsLive = True
                        If ordCount = 0 Then
                            reqParameters &= "{"
                        Else
                            reqParameters &= ",{"
                        End If
                        reqParameters &= """betId"":""" & newOrder.betId & ""","
                        ' sizeReduction is rounded to two decimals and written as a JSON string,
                        ' unlike the numeric size in placeOrders.
                        reqParameters &= """sizeReduction"":""" & Math.Round(newOrder.oldSize - newOrder.newSize, 2) & """}"
                    Next
                    reqParameters &= "]}"
                Else
                    ' placeOrders submits only the extra stake as a new LIMIT bet. For example,
                    ' oldSize 5 and newSize 8 place a bet of 3.
                    apiMethod = "placeOrders"
                    reqParameters = "{""marketId"":""" & market_no & "." & marketId & """,""instructions"":["

                    For ordCount = 0 To orders.Length - 1
                        newOrder = orders(ordCount)
                        If newOrder.betId <= 99000000 Then marketIsLive = True
                        If ordCount = 0 Then
                            reqParameters &= "{"
                        Else
                            reqParameters &= ",{"
                        End If
                        reqParameters &= """orderType"":""LIMIT"","
                        reqParameters &= """selectionId"":" & newOrder.selectionId & ","
                        reqParameters &= """handicap"":" & newOrder.handicap & ","
                        If newOrder.betType = BetTypeEnum.B Then
                            reqParameters &= """side"":""BACK"","
                        Else
                            reqParameters &= """side"":""LAY"","
                        End If
                        ' The price is oldPrice, because this branch is reached only when
                        ' orders(0) has the same old and new price. The persistenceType value is
                        ' appended by the Select Case below, which also closes both JSON objects.
                        reqParameters &= """limitOrder"":{""size"":" & Math.Round((newOrder.newSize - newOrder.oldSize), 2) & ",""price"":" & newOrder.oldPrice & ",""persistenceType"":"
                        Select Case newOrder.newBetPersistenceType
                            Case = BetPersistenceTypeEnum.IP
                                reqParameters &= """PERSIST""}}"
                            Case BetPersistenceTypeEnum.SP
                                reqParameters &= """MARKET_ON_CLOSE""}}"
                            Case BetPersistenceTypeEnum.NONE
                                reqParameters &= """LAPSE""}}"
                        End Select
                    Next
                    reqParameters &= "]}"

                End If
            End If

            ' The timer covers only the network or test-stream call, not building the request or
            ' parsing the reply.
            stopWatch.Reset()
            stopWatch.Start()

            Try

                ' The flag decides where the body goes. If any order had a betId at or below
                ' 99000000, the request goes to bfOrderTestStream; otherwise it goes to the
                ' endpoint at apiURL.
                If Not marketIsLive Then
                    repsonse = doPostData(url & apiMethod & "/", reqParameters, timeout, True, False, Nothing, "", False)
                Else
                    Select Case apiMethod
                        Case "cancelOrders"
                            repsonse = bfOrderTestStream.cancelTestBets(reqParameters, False, False)

                        Case "replaceOrders"
                            repsonse = bfOrderTestStream.updateTestBet(reqParameters, historicReplaySpeed, historicCallBack, testBfTicksAwayFromBest, tb)

                        Case "updateOrders"
                            repsonse = bfOrderTestStream.updateTestBetPersistence(reqParameters) ' This command updates persistence of existing bet only.


                        Case "placeOrders"
                            ' The test place call takes Date.MinValue and two False flags as its
                            ' fixed arguments, along with the tick offset taken from
                            ' tb.inPlayDelay.
                            repsonse = bfOrderTestStream.placeTestBets(reqParameters, False, testBfTicksAwayFromBest, Date.MinValue, historicCallBack, tb)
                        Case Else
                            repsonse = ""

                    End Select

                End If
            Catch ex As Exception
                ' This rethrows into the outer Catch. There the request is logged, errorCode
                ' becomes API_ERROR, and the stopWatch timing below is skipped.
                Throw ex

            End Try
            stopWatch.Stop()
            ' responseTime keeps the last call's duration in milliseconds for the rest of the
            ' class to read.
            responseTime = stopWatch.ElapsedMilliseconds

            resp = JSON.JSON.JsonDecode(repsonse)
            ' loginError only decides whether the request and response are written to the
            ' diagnostic log at the end. It is set by any non-SUCCESS status, at the top level or
            ' in a single instruction.
            If resp("status") <> "SUCCESS" Then
                loginError = True
            End If


            ' Per-instruction reports are parsed for full or partial success and for two failure
            ' codes that still carry instruction detail. Any other reply is mapped from its
            ' top-level errorCode alone.
            If resp("status") = "SUCCESS" Or resp("status") = "PROCESSED_WITH_ERRORS" _
           Or (resp("status") = "FAILURE" And resp("errorCode") = "BET_ACTION_ERROR") _
           Or (resp("status") = "FAILURE" And resp("errorCode") = "INSUFFICIENT_FUNDS") Then


                ' The result array is sized from the reply, not from orders. Each slot is filled
                ' in the same order as the instructionReports.
                ReDim result.betResults(resp("instructionReports").count - 1)

                For REQ_ID = 0 To resp("instructionReports").count - 1

                    result.betResults(REQ_ID) = New UpdateBetsResult()

                    ' Despite its name, this variable holds the whole instruction report object
                    ' for the current index.
                    betId = resp("instructionReports")(REQ_ID)

                    If betId("status") <> "SUCCESS" Then
                        loginError = True
                    End If

                    Select Case apiMethod
                        Case "replaceOrders"
                            ' The bet id sits in a different place for each method. For replace it
                            ' is under the cancel half of the report. For placeOrders it is taken
                            ' from orders at the same index, which assumes the reports come back
                            ' in request order.
                            result.betResults(REQ_ID).betId = betId("cancelInstructionReport")("instruction")("betId")
                        Case "updateOrders", "cancelOrders"
                            result.betResults(REQ_ID).betId = betId("instruction")("betId")
                        Case "placeOrders"
                            result.betResults(REQ_ID).betId = orders(REQ_ID).betId
                    End Select

                    ' A successful instruction gets a method-specific success code. A failed one
                    ' has its instruction errorCode translated. An error code that is not listed
                    ' leaves resultCode unassigned here.
                    Select Case betId("status").ToString
                        Case "SUCCESS"
                            Select Case apiMethod
                                Case "replaceOrders"
                                    result.betResults(REQ_ID).resultCode = UpdateBetsResultEnum.OK
                                Case "cancelOrders"
                                    result.betResults(REQ_ID).resultCode = UpdateBetsResultEnum.BET_CANCELLED_REMAINING_UNMATCHED
                                Case "placeOrders"
                                    result.betResults(REQ_ID).resultCode = UpdateBetsResultEnum.NEW_BET_SUBMITTED_SUCCESSFULLY
                                Case "updateOrders"
                                    result.betResults(REQ_ID).resultCode = UpdateBetsResultEnum.PERSISTENCE_MODIFICATION_SUCCESS
                            End Select
                            result.betResults(REQ_ID).success = True
                        Case Else
                            result.betResults(REQ_ID).success = False

                            Select Case betId("errorCode").ToString
                                Case "INVALID_BET_SIZE"
                                    result.betResults(REQ_ID).resultCode = UpdateBetsResultEnum.INVALID_SIZE
                                Case "INVALID_RUNNER"
                                    result.betResults(REQ_ID).resultCode = UpdateBetsResultEnum.UNKNOWN_ERROR
                                Case "BET_TAKEN_OR_LAPSED"
                                    result.betResults(REQ_ID).resultCode = UpdateBetsResultEnum.BET_TAKEN_OR_LAPSED
                                Case "BET_IN_PROGRESS"
                                    result.betResults(REQ_ID).resultCode = UpdateBetsResultEnum.BET_IN_PROGRESS
                                Case "RUNNER_REMOVED"
                                    result.betResults(REQ_ID).resultCode = UpdateBetsResultEnum.RUNNER_REMOVED
                                Case "MARKET_NOT_OPEN_FOR_BETTING"
                                    result.betResults(REQ_ID).resultCode = UpdateBetsResultEnum.BET_CANNOT_BE_ACCEPTED
                                Case "LOSS_LIMIT_EXCEEDED"
                                    result.betResults(REQ_ID).resultCode = UpdateBetsResultEnum.LOSS_LIMIT_EXCEEDED
                                Case "MARKET_NOT_OPEN_FOR_BSP_BETTING"
                                    result.betResults(REQ_ID).resultCode = UpdateBetsResultEnum.BSP_BETTING_NOT_ALLOWED
                                Case "INVALID_PRICE_EDIT"
                                    result.betResults(REQ_ID).resultCode = UpdateBetsResultEnum.BSP_INVALID_PRICE_LIMIT
                                Case "INVALID_ODDS"
                                    result.betResults(REQ_ID).resultCode = UpdateBetsResultEnum.INVALID_PRICE
                                Case "INSUFFICIENT_FUNDS"
                                    result.betResults(REQ_ID).resultCode = UpdateBetsResultEnum.EXCEEDED_EXPOSURE_OR_AVAILABLE_TO_BET_BALANCE
                                Case "INVALID_PERSISTENCE_TYPE"
                                    result.betResults(REQ_ID).resultCode = UpdateBetsResultEnum.BSP_INVALID_PERSISTENCE
                                Case "ERROR_IN_MATCHER"
                                    result.betResults(REQ_ID).resultCode = UpdateBetsResultEnum.UNKNOWN_ERROR
                                Case "INVALID_BACK_LAY_COMBINATION"
                                    result.betResults(REQ_ID).resultCode = UpdateBetsResultEnum.UNKNOWN_ERROR
                                Case "ERROR_IN_ORDER"
                                    ' For ERROR_IN_ORDER and CANCELLED_NOT_PLACED, the top-level
                                    ' errorCode is checked first, so an account-wide
                                    ' INSUFFICIENT_FUNDS is reported as an exposure or balance
                                    ' failure.
                                    If resp("errorCode") = "INSUFFICIENT_FUNDS" Then
                                        result.betResults(REQ_ID).resultCode = UpdateBetsResultEnum.EXCEEDED_EXPOSURE_OR_AVAILABLE_TO_BET_BALANCE
                                    Else
                                        result.betResults(REQ_ID).resultCode = UpdateBetsResultEnum.UNKNOWN_ERROR
                                    End If
                                Case "INVALID_BID_TYPE"
                                    result.betResults(REQ_ID).resultCode = UpdateBetsResultEnum.UNKNOWN_ERROR
                                Case "INVALID_BET_ID"
                                    result.betResults(REQ_ID).resultCode = UpdateBetsResultEnum.INVALID_BET_ID
                                Case "CANCELLED_NOT_PLACED"
                                    If resp("errorCode") = "INSUFFICIENT_FUNDS" Then
                                        result.betResults(REQ_ID).resultCode = UpdateBetsResultEnum.EXCEEDED_EXPOSURE_OR_AVAILABLE_TO_BET_BALANCE
                                    Else
                                        ' A cancelled-not-placed instruction is refined to
                                        ' INVALID_PROFIT_RATIO only when a nested
                                        ' placeInstructionReport exists and carries that
                                        ' errorCode.
                                        If Not IsNothing(betId("placeInstructionReport")) Then
                                            If Not IsNothing(betId("placeInstructionReport")("errorCode")) Then
                                                If betId("placeInstructionReport")("errorCode") = "INVALID_PROFIT_RATIO" Then
                                                    result.betResults(REQ_ID).resultCode = UpdateBetsResultEnum.INVALID_PROFIT_RATIO
                                                Else
                                                    result.betResults(REQ_ID).resultCode = UpdateBetsResultEnum.CANCELLED_NOT_PLACED
                                                End If
                                            Else
                                                result.betResults(REQ_ID).resultCode = UpdateBetsResultEnum.CANCELLED_NOT_PLACED
                                            End If
                                        Else
                                            result.betResults(REQ_ID).resultCode = UpdateBetsResultEnum.CANCELLED_NOT_PLACED
                                        End If
                                    End If
                                Case "RELATED_ACTION_FAILED"
                                    result.betResults(REQ_ID).resultCode = UpdateBetsResultEnum.UNKNOWN_ERROR
                                ' NO_ACTION_REQUIRED counts as OK in resultCode, but success stays
                                ' False because the status was not SUCCESS.
                                Case "NO_ACTION_REQUIRED"
                                    result.betResults(REQ_ID).resultCode = UpdateBetsResultEnum.OK

                            End Select
                    End Select
                    Select Case apiMethod

                        Case "replaceOrders"
                            ' For a replace, sizeCancelled is taken from the cancel half. A new
                            ' bet id is reported only if the cancel and the following place both
                            ' succeeded; otherwise it is 0.
                            If betId("cancelInstructionReport")("status") = "SUCCESS" Then
                                result.betResults(REQ_ID).sizeCancelled = betId("cancelInstructionReport")("sizeCancelled")
                                If betId("placeInstructionReport")("status") = "SUCCESS" Then
                                    result.betResults(REQ_ID).newBetId = betId("placeInstructionReport")("betId").ToString
                                Else
                                    result.betResults(REQ_ID).newBetId = 0
                                End If
                            Else
                                result.betResults(REQ_ID).sizeCancelled = 0
                                result.betResults(REQ_ID).newBetId = 0
                            End If
                        Case "updateOrders"
                            result.betResults(REQ_ID).sizeCancelled = 0
                            result.betResults(REQ_ID).newBetId = 0
                        Case "cancelOrders"
                            result.betResults(REQ_ID).sizeCancelled = betId("sizeCancelled")
                            result.betResults(REQ_ID).newBetId = 0
                        Case "placeOrders"
                            result.betResults(REQ_ID).sizeCancelled = 0
                            ' A placed bet's new id comes from the report itself, or 0 if the
                            ' report has no betId, for example when the placement failed.
                            If Not IsNothing(betId("betId")) Then
                                result.betResults(REQ_ID).newBetId = betId("betId").ToString
                            Else
                                result.betResults(REQ_ID).newBetId = 0
                            End If
                    End Select
                    ' newPrice and newSize are always zeroed, whatever the method or status.
                    result.betResults(REQ_ID).newPrice = 0
                    result.betResults(REQ_ID).newSize = 0



                Next


            Else

                ' This mapping is reached only for replies whose instruction reports are not
                ' parsed. betResults is not filled in that case, and unlisted codes keep the
                ' earlier OK.
                Select Case resp("errorCode").ToString
                    Case "ERROR_IN_MATCHER"
                        result.errorCode = UpdateBetsErrorEnum.BBM_DAEMON_NOT_AVAILABLE
                    Case "BET_ACTION_ERROR"
                        result.errorCode = UpdateBetsErrorEnum.API_ERROR
                    Case "INVALID_ACCOUNT_STATE"
                        result.errorCode = UpdateBetsErrorEnum.ACCOUNT_SUSPENDED
                    Case "INVALID_WALLET_STATUS"
                        result.errorCode = UpdateBetsErrorEnum.ACCOUNT_SUSPENDED
                    Case "INSUFFICIENT_FUNDS"
                        result.errorCode = UpdateBetsErrorEnum.API_ERROR
                    Case "LOSS_LIMIT_EXCEEDED"
                        result.errorCode = UpdateBetsErrorEnum.API_ERROR
                    Case "MARKET_SUSPENDED"
                        result.errorCode = UpdateBetsErrorEnum.MARKET_STATUS_INVALID
                    Case "MARKET_NOT_OPEN_FOR_BETTING"
                        result.errorCode = UpdateBetsErrorEnum.MARKET_STATUS_INVALID
                    Case "DUPLICATE_TRANSACTION"
                        result.errorCode = UpdateBetsErrorEnum.API_ERROR
                    Case "INVALID_ORDER"
                        result.errorCode = UpdateBetsErrorEnum.API_ERROR
                    Case "INVALID_MARKET_ID"
                        result.errorCode = UpdateBetsErrorEnum.INVALID_MARKET_ID
                    Case "PERMISSION_DENIED"
                        result.errorCode = UpdateBetsErrorEnum.FROM_COUNTRY_FORBIDDEN
                    Case "DUPLICATE_BETIDS"
                        result.errorCode = UpdateBetsErrorEnum.API_ERROR
                    Case "NO_ACTION_REQUIRED"
                        result.errorCode = UpdateBetsErrorEnum.OK
                    Case "SERVICE_UNAVAILABLE"
                        result.errorCode = UpdateBetsErrorEnum.API_ERROR
                    Case "REJECTED_BY_REGULATOR"
                        result.errorCode = UpdateBetsErrorEnum.FROM_COUNTRY_FORBIDDEN

                End Select
            End If
            If loginError Then
                ' Both the request body and the raw reply are logged, so a failed instruction can
                ' be traced to the JSON that produced it.
                logDiagnostic(Nothing, String.Format("Update bet failure.{0}Request:{1}{2}Response:{3}", vbCrLf, reqParameters, vbCrLf, repsonse), Nothing)
            End If

        Catch ex As Exception
            ' Any exception, including a bad betId, an empty batch, a transport error or a reply
            ' missing the expected keys, ends here. repsonse may still be empty if the failure
            ' happened before the call returned.
            logDiagnostic(Nothing, String.Format("{0}{1}Request:{2}{3}Response:{4}", ex, vbCrLf, reqParameters, vbCrLf, repsonse), Nothing)

            result.errorCode = UpdateBetsErrorEnum.API_ERROR
        Finally
            ' This restores the thread culture saved at entry, so the forced en-US formatting
            ' never reaches the caller.
            Thread.CurrentThread.CurrentCulture = currentCultureInfo

        End Try
        Return result


    End Function


End Class
