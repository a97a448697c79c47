' Attaches to a running Excel instance through late-bound COM, finds the configured workbook and
' worksheets by name, and keeps them in shared fields so later calls can reuse them.
' checkMarketSelectThread and getWorksheets fill those fields only while they are still Nothing.
' releaseExcelThread releases the cached references through NAR and clears them, so the next
' lookup starts from scratch. The market-check and release threads both hold tb.excelSync while
' they touch Excel objects, and changes to the status bar and checkbox run on MainForm's thread
' through Invoke.
Imports System.Threading
Imports System.Text.RegularExpressions
Imports System.Runtime.InteropServices.Marshal
Partial Public Class Excel
    ''' <summary>
    ''' Bet-logging sheet, looked up only when tb.excelLogMyBets is set; getWorksheets accepts a
    ''' sheet named excelSheet &amp; "_MyBets" or a sheet named "MyBets".
    ''' </summary>
    Public myBetsWS As Object
    ''' <summary>
    ''' Sheet count, read once when the workbook is found; both sheet-search loops run up to this
    ''' value.
    ''' </summary>
    Public xlWSCount As Integer
    Public quickPickWS As Object
    Private xlResultsWS As Object
    Private tb_ As betfairTabPage
    Private prevMarketId As String
    Private bf As BetfairAPI
    ''' <summary>
    ''' Set back to True when Excel is released.
    ''' </summary>
    Private shouldChangeQuickPickWS As Boolean
    Public xlWB As Object
    Public xlWBs As Object
    ''' <summary>
    ''' Short-lived COM references; each one is passed to NAR right after use so that no extra Excel
    ''' references stay alive.
    ''' </summary>
    Public xlWBTemp, xlWSTemp, xlWSTemp1, xlWStb As Object
    ''' <summary>
    ''' Signalled by checkMarketSelectThread once its check completes for a closed market.
    ''' </summary>
    Public excelUpdateComplete As ManualResetEvent
    ''' <summary>
    ''' Cache for getRaceType; "" means not yet worked out and "N/A" means no win market was found.
    ''' </summary>
    Private currentRaceType As String
    ''' <summary>
    ''' Attaches to Excel, the workbook and the sheet if they are not cached, then reads the single
    ''' cell one row below and 16 columns right of tb.excelCell and hands it to
    ''' processSpecialTriggers. Any exception is swallowed, and in that case excelUpdateComplete is
    ''' not set.
    ''' </summary>
    Private Sub checkMarketSelectThread(ByVal marketClosed As Boolean)
        SyncLock tb.excelSync
            Try
                Dim mo_ais, o As Object
                Dim orChangeFullStream, changeFullStream As Boolean
                Dim countDown As Integer
                Dim row, col, i As Integer
                Dim params, prevRefreshRate As String
                Dim xlType As Type
                params = ""
                xlType = Type.GetTypeFromProgID("Excel.Application")
                excelRefToRowCol(tb.excelCell, row, col)
                If IsNothing(xl) Then
                    If tb.excelFileName = "" Then
                        ' GetObject with no path binds to an Excel instance that is already
                        ' running and throws if there is none.
                        xl = GetObject(, "Excel.Application")
                    Else
                        ' Binding to the file yields the workbook, and its Application is the
                        ' instance that hosts it.
                        xl = GetObject(tb.excelFileName).Application
                    End If
                End If
                If IsNothing(xlWB) Then
                    xlWBs = xl.Workbooks
                    Dim count As Integer = xlWBs.Count
                    For i = 1 To count
                        xlWBTemp = xlWBs.Item(i)
                        If xlWBTemp.Name = tb.excelWorkBook Then
                            ' Fetching the item a second time gives xlWB its own reference count,
                            ' so releasing xlWBTemp below leaves xlWB usable.
                            xlWB = xlWBs.Item(i)
                            xlWSTemp = xlWB.Worksheets
                            xlWSCount = xlWSTemp.Count
                            NAR(xlWSTemp)
                        End If
                        NAR(xlWBTemp)
                    Next
                    NAR(xlWBTemp)
                    NAR(xlWBs)
                End If
                ' Once xlWS is found, the rest of the passes do nothing.
                For i = 1 To xlWSCount
                    If IsNothing(xlWS) Then
                        xlWSTemp = xlWB.Worksheets
                        xlWSTemp1 = xlWSTemp.Item(i)
                        If xlWSTemp1.name = tb.excelSheet Then
                            xlWS = xlWSTemp.Item(i)
                        End If
                        NAR(xlWSTemp1)
                        NAR(xlWSTemp)
                    End If
                Next
                ' Passing the same reference as both start and end selects exactly one cell.
                o = CType(getXLRange(rowColToExcelRef(row + 1, col + 16), rowColToExcelRef(row + 1, col + 16), "Getting refresh rate cell", Nothing), Object)
                processSpecialTriggers(o, "")
                If marketClosed Then
                    Me.excelUpdateComplete.Set()
                End If
            Catch ex As Exception
            End Try
        End SyncLock
    End Sub
    ''' <summary>
    ''' Val turns a non-numeric ref into 0, and any exception returns Nothing, so callers must check
    ''' for Nothing.
    ''' </summary>
    Private Function getBet(ByVal ref As String) As GetBetResp
        Try
            Return (bf.getBet(Val(ref), tb.ausMarket, False, 30000, False))
        Catch ex As Exception
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Decrements the runtime-callable wrapper count, ignores release errors, and always sets the
    ''' caller's variable to Nothing through ByRef.
    ''' </summary>
    Private Sub NAR(ByRef o As Object)
        Try
            If Not IsNothing(o) Then ReleaseComObject(o)
        Catch
        Finally
            o = Nothing
        End Try
    End Sub
    ''' <summary>
    ''' Runs the release on a background thread so the caller never waits on excelSync, and the
    ''' thread does not keep the process alive.
    ''' </summary>
    Public Sub releaseExcel()
        Try
            Dim thread As New Thread(AddressOf releaseExcelThread)
            thread.IsBackground = True
            thread.Start()
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Handlers are detached first so no event can use Excel objects while they are being released;
    ''' the sheets go before the workbook and the application goes last.
    ''' </summary>
    Private Sub releaseExcelThread()
        Try
            SyncLock tb.excelSync
                RemoveHandler tb_.quickPickList.contentChanged, AddressOf quickPickListChanged
                RemoveHandler MainForm.historicTimeLineStopped, AddressOf historicTimeLineStopped
                prevMarketId = ""
                NAR(xlResultsWS)
                NAR(myBetsWS)
                NAR(xlWStb)
                NAR(xlWS)
                NAR(xlWB)
                NAR(quickPickWS)
                NAR(xl)
                xlResultsWS = Nothing
                myBetsWS = Nothing
                xlWStb = Nothing
                xlWS = Nothing
                xlWB = Nothing
                quickPickWS = Nothing
                shouldChangeQuickPickWS = True
            End SyncLock
            ' Cleared outside the lock, after NAR has already released it.
            xl = Nothing
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Creates a 2-D array that starts at index 1, like the arrays Excel uses for range values; for
    ''' example nRows 3 and nCols 2 give indices (1..3, 1..2).
    ''' </summary>
    Private Function xlCreateRangeArray(ByVal arrayType As Type, ByVal nRows As Integer, ByVal nCols As Integer) As Array
        Dim lengths() As Integer = {nRows, nCols}
        Dim lowerBounds() As Integer = {1, 1}
        Dim ar_ As Array = Array.CreateInstance(arrayType, lengths, lowerBounds)
        Return ar_
    End Function
    ''' <summary>
    ''' Returns the run of digits and dots that follows the first occurrence of opt, and removes
    ''' that run, but not opt, from trigger. For example, with trigger "BACK-S2.5-X" and opt "-S",
    ''' InStr gives 5 and i becomes 7, "2.5" is read, the run stops at "-", and trigger becomes
    ''' "BACK-S-X". If opt is missing, the result is "" and trigger is unchanged.
    ''' </summary>
    Private Function getParam(ByRef trigger As String, ByVal opt As String) As String
        Dim i As Integer
        Dim count As Integer
        Dim value As String = ""
        i = InStr(trigger, opt)
        If i Then
            i = i + Len(opt)
            Dim pos As Integer = i
            Dim endParam As Boolean
            While i <= Len(trigger) And Not endParam
                ' i is a 1-based InStr position, so the character index is i - 1.
                Select Case trigger(i - 1)
                    Case "0" To "9", "."
                        count += 1
                        value = value & trigger(i - 1)
                        i = i + 1
                    Case Else
                        endParam = True
                End Select
            End While
            If count > 0 Then
                trigger = trigger.Remove(pos - 1, count)
            End If
        End If
        getParam = value
    End Function

    ''' <summary>
    ''' Fills the cached workbook and worksheet fields. It keeps retrying while Excel reports that
    ''' it is busy and gives up on any other error. Unlike the thread routines, it takes no lock
    ''' itself.
    ''' </summary>
    Private Sub getWorksheets()
        Dim i As Integer
        Dim retry, resetWorkSheets As Boolean
        Dim wb As String = ""
        Dim retriesDue As Integer
        If IsNothing(xl) Then
            If tb.excelFileName = "" Then
                logDiagnostic(tb, "Getting Excel.Application object.")
                xl = GetObject(, "Excel.Application")
            Else
                logDiagnostic(tb, String.Format("Getting Excel.Application object for file name:{0}", tb.excelFileName))
                xl = GetObject(tb.excelFileName).Application
            End If
        End If

        Do
            retry = False
            Try
                resetWorkSheets = False
                If IsNothing(xlWB) Then
                    xlWBs = xl.Workbooks
                    Dim count As Integer = xlWBs.Count
                    For i = 1 To count
                        xlWBTemp = xlWBs.Item(i)
                        ' Gathers every workbook name so a failed lookup can log what was
                        ' available.
                        wb &= xlWBTemp.Name & ";"
                        If xlWBTemp.Name = tb.excelWorkBook Then
                            xlWB = xlWBs.Item(i)
                            xlWSTemp = xlWB.Worksheets
                            xlWSCount = xlWSTemp.Count
                            NAR(xlWSTemp)
                        End If
                        NAR(xlWBTemp)
                    Next
                    NAR(xlWBTemp)
                    NAR(xlWBs)
                End If
                If IsNothing(xlWB) Then
                    logDiagnostic(tb, String.Format("Could not find workbook:{0}. Existing workbooks:{1}", tb.excelWorkBook, wb))
                    Exit Do
                End If
                ' The sheets are scanned again only when some sheet that is needed is still
                ' missing.
                If IsNothing(xlWS) Then resetWorkSheets = True
                If IsNothing(xlWStb) And Not IsNothing(tb.tbExcelSheet) Then resetWorkSheets = True
                If tb.excelLogMyBets And IsNothing(myBetsWS) Then resetWorkSheets = True
                If tb.excelExportQuickPick And IsNothing(quickPickWS) Then resetWorkSheets = True
                If resetWorkSheets Then
                    For i = 1 To xlWSCount
                        If IsNothing(xlWS) Then
                            xlWSTemp = xlWB.Worksheets
                            xlWSTemp1 = xlWSTemp.Item(i)
                            If xlWSTemp1.name = tb.excelSheet Then
                                xlWS = xlWSTemp.Item(i)
                            End If
                            NAR(xlWSTemp1)
                            NAR(xlWSTemp)
                        End If
                        If IsNothing(xlWStb) And Not IsNothing(tb.tbExcelSheet) Then
                            xlWSTemp = xlWB.Worksheets
                            xlWSTemp1 = xlWSTemp.Item(i)
                            If xlWSTemp1.name = tb.tbExcelSheet Then
                                xlWStb = xlWSTemp.Item(i)
                            End If
                            NAR(xlWSTemp1)
                            NAR(xlWSTemp)
                        End If
                        If tb.excelLogMyBets And IsNothing(myBetsWS) Then
                            xlWSTemp = xlWB.Worksheets
                            xlWSTemp1 = xlWSTemp.Item(i)
                            ' Whichever of the two names comes first in sheet order is kept,
                            ' because the field is no longer Nothing after a match.
                            If xlWSTemp1.name = tb.excelSheet & "_MyBets" Then
                                myBetsWS = xlWSTemp.Item(i)
                            ElseIf xlWSTemp1.name = "MyBets" Then
                                myBetsWS = xlWSTemp.Item(i)
                            End If
                            NAR(xlWSTemp1)
                            NAR(xlWSTemp)
                        End If
                        If tb.excelExportQuickPick And IsNothing(quickPickWS) Then
                            xlWSTemp = xlWB.Worksheets
                            xlWSTemp1 = xlWSTemp.Item(i)
                            If xlWSTemp1.name = tb.excelSheet & "_QuickPickList" Then
                                quickPickWS = xlWSTemp.Item(i)
                            End If
                            NAR(xlWSTemp1)
                            NAR(xlWSTemp)
                        End If
                    Next
                End If
            Catch ex As Exception
                tb.excelActivityLogAdd("Error retrieving workbooks and worksheets:" & ex.ToString)
                ' Busy errors are retried every 10 ms with no limit, and only every 3000th attempt
                ' is logged, which is at least 30 seconds apart; any other error ends the loop
                ' after it is logged.
                If InStr(ex.ToString, "RPC_E_SERVERCALL_RETRYLATER") <> 0 Or InStr(ex.ToString, "0x800AC472") <> 0 Then
                    retry = True
                    retriesDue = retriesDue + 1
                    If retriesDue Mod 3000 = 0 Then
                        logDiagnostic(tb, String.Format("Error retrieving workbooks and worksheets. (Attempt:{0}):", retriesDue) & ex.ToString)
                    End If
                    Thread.Sleep(10)
                Else
                    logDiagnostic(tb, "Error retrieving workbooks and worksheets:" & ex.ToString)
                End If
            End Try
        Loop While retry
    End Sub
    Private Sub updateStatusBar()
        Try
            ' Invoke is synchronous, so this waits until the UI thread has refreshed.
            Dim del As New updateStatusBarDeleg(AddressOf updateStatusBarMainThread)
            MainForm.Invoke(del)
        Catch ex As Exception

        End Try

    End Sub
    Private Sub updateStatusBarMainThread()
        Try
            MainForm.statBar.Refresh()
            For Each tb1 As betfairTabPage In MainForm.TabControl1.TabPages
                tb1.fullStreamCheckBox.Visible = My.Settings.streamPrices
                ' The refresh-rate controls stay visible unless this tab has full streaming on and
                ' the streamPrices setting is on.
                tb1.refreshRate.Visible = Not tb1.fullStreamingEnabled Or Not My.Settings.streamPrices
                tb1.label3.Visible = Not tb1.fullStreamingEnabled Or Not My.Settings.streamPrices
            Next

        Catch ex As Exception

        End Try
    End Sub
    Private Sub setFullStream(ByVal fullStreamOn As Boolean)
        Try
            MainForm.Invoke(Sub() setFullStreamMainThread(fullStreamOn))
        Catch ex As Exception

        End Try
    End Sub
    Private Sub setFullStreamMainThread(ByVal fullStreamOn As Boolean)
        ' Cleared while Checked is changed and restored afterwards, even if setting Checked
        ' throws.
        tb.applyFullStreamAllCoupon = False
        Try
            tb.fullStreamCheckBox.Checked = fullStreamOn
        Catch
        End Try
        tb.applyFullStreamAllCoupon = True
    End Sub
    ''' <summary>
    ''' With 0 decimals, Int rounds toward negative infinity (2.7 gives 2 and -2.7 gives -3).
    ''' Otherwise Math.Round rounds halves to even (2.345 to 2 places gives 2.34).
    ''' </summary>
    Private Function roundAmount(ByVal n As Decimal, ByVal decimals As Integer) As Decimal
        If decimals = 0 Then
            Return Int(n)
        Else
            Return Math.Round(n, decimals)
        End If
    End Function
    ''' <summary>
    ''' Returns the event name of the win market, which is either this node itself or one of its
    ''' related events, loaded on demand. The result is cached for every later call whatever node is
    ''' passed in; "N/A" means none was found, and an exception leaves "" so the next call tries
    ''' again.
    ''' </summary>
    Private Function getRaceType(ByVal marketNode As eventTreeNode) As String
        Try
            If currentRaceType <> "" Then
                Return currentRaceType
            End If
            If marketNode.bfEvent.isWinMarket Then currentRaceType = marketNode.bfEvent.eventName : Return currentRaceType

            If IsNothing(marketNode.relatedEvents) Then marketNode.relatedEvents = New ArrayList
            If marketNode.relatedEvents.Count = 0 Then
                MainForm.selectMarketTreeFrm.selectMarketTree.addRelatedEvents(marketNode)
            End If
            For Each match As eventTreeNode In marketNode.relatedEvents
                If match.bfEvent.isWinMarket Then currentRaceType = match.bfEvent.eventName : Return currentRaceType
            Next
            currentRaceType = "N/A"
        Catch ex As Exception
            currentRaceType = ""
        End Try
        Return currentRaceType
    End Function


End Class
