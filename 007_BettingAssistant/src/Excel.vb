' Writes values into Excel over COM and keeps a list of bet references that is saved to, and
' loaded from, a text file. setCells and setCell take a shared lock and retry every 500 ms while
' Excel reports it is busy. They return an empty string on success or an error message on failure.
' loadLogRefs refills the list through addLogRef, and saveLogRefs writes it back in key order.
' clearBetOutcomes blanks the results rows and empties the list. logRefs must already hold a list
' before any of these run, because none of them creates it.
Imports Betting_Assistant.BetFairObjects
Imports Betting_Assistant.Shared
Imports System.Threading.Thread
Imports System.IO

Partial Public Class Excel

    ''' <summary>
    ''' Holds bet references keyed by the reference string, with ExcelResultBetId values; SortedList
    ''' keeps keys in order, so saveLogRefs writes them sorted.
    ''' </summary>
    Public logRefs As SortedList
    ' Set value of a group of cells
    Private Function setCells(xlRange As Object, wCells As Object(,), action As String) As String
        ' Only the busy-server branch sets resendData, so every other outcome ends the loop after
        ' one pass.
        Dim resendData As Boolean = False
        Dim err As Boolean = False
        ' count survives across retries, so a progress entry is logged on attempts 20, 40, 60 and
        ' so on.
        Dim count As Integer
        Dim errMsg As String = ""
        Do
            Try
                If resendData Then
                    ' The half-second pause comes before a retry, never before the first attempt.
                    Sleep(500)
                End If
                resendData = False
                ' The lock keeps other threads from making Excel COM calls while this write is in
                ' progress.
                SyncLock (Module1.excelCOMSync)
                    count += 1
                    If count Mod 20 = 0 Then
                        tb.excelActivityLogAdd(action & " (attempt " & count & "): setCells")
                    End If
                    ' Assigning a 2-D array writes the whole block in one COM call; its shape
                    ' should match the range.
                    xlRange.Value = wCells
                End SyncLock
            Catch ex As Exception
                excelLog(action, ex.ToString)
                ' Busy or call-rejected errors are retried with no attempt limit, so the loop runs
                ' until Excel accepts the write.
                If InStr(ex.ToString, "RPC_E_SERVERCALL_RETRYLATER") <> 0 Or InStr(ex.ToString, "0x800AC472") <> 0 Then
                    resendData = True
                Else
                    If InStr(ex.ToString, "RPC server is unavailable") <> 0 Then
                        ' When the Excel process is gone, every cached COM reference is released.
                        NAR(xlResultsWS)
                        NAR(myBetsWS)
                        NAR(xlWStb)
                        NAR(xlWS)
                        NAR(xlWB)
                        NAR(quickPickWS)
                        NAR(xl)
                    End If
                    ' Any error that is not a busy error is final: the loop stops and the message
                    ' is kept for the return value.
                    err = True
                    errMsg = ex.ToString
                End If
            End Try
        Loop While resendData = True
        If err Then
            ' Callers treat any non-empty return as failure; clearBetOutcomes stops on it.
            setCells = "Error copying Excel cells." & vbLf & errMsg
        Else
            If Module1.logExcelDiagnosticData Then
                logDiagnostic(tb, action & ": cols:" & xlRange.Columns.Count & " start col:" & xlRange.Column & " rows:" & xlRange.Rows.Count & " start row:" & xlRange.Row, Nothing)
            End If
            setCells = ""
        End If
    End Function

    ' Set value of a single cell
    Private Function setCell(cell As Object, v As String, action As String) As String
        ' Follows the same retry, lock and release logic as setCells, but for one cell and a
        ' string value.
        Dim resendData As Boolean = False
        Dim err As Boolean = False
        Dim count As Integer
        Dim errMsg As String = ""
        Do
            Try
                If resendData Then
                    Sleep(500)
                End If
                resendData = False
                SyncLock (Module1.excelCOMSync)
                    count += 1
                    If count Mod 20 = 0 Then
                        ' As in setCells, a progress entry is logged only on every 20th attempt.
                        tb.excelActivityLogAdd(action & " (attempt " & count & "): setCell")
                    End If
                    cell.value = v
                End SyncLock
            Catch ex As Exception
                excelLog(action, ex.ToString)
                If InStr(ex.ToString, "RPC_E_SERVERCALL_RETRYLATER") <> 0 Or InStr(ex.ToString, "0x800AC472") <> 0 Then
                    resendData = True
                Else
                    If InStr(ex.ToString, "RPC server is unavailable") <> 0 Then
                        NAR(xlResultsWS)
                        NAR(myBetsWS)
                        NAR(xlWStb)
                        NAR(xlWS)
                        NAR(xlWB)
                        NAR(quickPickWS)
                        NAR(xl)
                    End If
                    err = True
                    errMsg = ex.ToString
                End If
            End Try
        Loop While resendData = True
        If err Then
            ' A non-empty result marks failure, and it carries the full exception text.
            setCell = "Error copying Excel cell." & vbLf & errMsg
        Else
            If Module1.logExcelDiagnosticData Then
                logDiagnostic(tb, action & ". col:" & cell.Column & " row:" & cell.Row & " value:" & v, Nothing)
            End If
            setCell = ""
        End If
    End Function


    ''' <summary>
    ''' A reference that is already present is ignored, so the first data stored for a reference is
    ''' kept. Any exception is swallowed.
    ''' </summary>
    Public Sub addLogRef(ByVal ref As String, ByVal marketId As String, ByVal ausMarket As Boolean, ByVal selecName As String, marketName As String)
        Try
            If Not logRefs.Contains(ref) Then
                Dim refData As New ExcelResultBetId(ref, marketId, marketName, selecName, ausMarket)
                logRefs.Add(ref, refData)
            End If
            If tb.logResults Then
                Dim logRef As ExcelResultBetId
                Dim refStr = ""
                For Each key In logRefs
                    Dim litem As DictionaryEntry = key
                    logRef = litem.Value
                    refStr = refStr & logRef.id & " "
                Next
            End If
        Catch ex2 As Exception
        End Try
    End Sub

    Public Sub saveLogRefs()
        Try
            If Not IsNothing(tb) Then
                Dim ausMarketStr As String
                Dim logRef As ExcelResultBetId
                Dim loopCounter As Integer
                Dim path As String
                ' The file name includes the profile unless the profile is Default, and always
                ' includes the workbook and sheet names, so each sheet keeps its own file.
                If currentProfile = "Default" Then
                    path = Module1.logPath & "\" & "Excel_BetRefs_" & tb.excelWorkBook & "_" & tb.excelSheet & ".txt"
                Else
                    path = Module1.logPath & "\" & "Excel_" & currentProfile & "_BetRefs_" & tb.excelWorkBook & "_" & tb.excelSheet & ".txt"
                End If
                ' Nothing is written unless both the workbook name and the sheet name are set.
                If tb.excelWorkBook <> "" And tb.excelSheet <> "" Then
                    ' Output mode replaces the existing file, so the file always mirrors the
                    ' current list.
                    FileOpen(1, path, OpenMode.Output, OpenAccess.Write)
                    For loopCounter = 0 To logRefs.Count - 1
                        logRef = logRefs.GetByIndex(loopCounter)
                        If logRef.ausMarket Then
                            ausMarketStr = "Y"
                        Else
                            ausMarketStr = "N"
                        End If
                        ' Each record is id|marketName|selectionName|Y or N|marketId, which is the
                        ' field order loadLogRefs reads.
                        PrintLine(1, logRef.id & "|" & logRef.marketName & "|" & logRef.selectionName & "|" & ausMarketStr & "|" & logRef.marketId)
                    Next
                    FileClose(1)
                End If
            End If
        Catch ex2 As Exception
            logDiagnostic(tb, "Error saving bet references:" & ex2.ToString, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds logRefs from the file that saveLogRefs writes, using the same path rules.
    ''' </summary>
    Public Sub loadLogRefs()
        Try
            Dim ausMarketStr As String = ""
            Dim ausMarket As Boolean
            Dim logRef As String
            Dim marketId As String = ""
            Dim selecName As String
            Dim marketName As String
            Dim path As String
            Dim line() As String
            If currentProfile = "Default" Then
                path = Module1.logPath & "\" & "Excel_BetRefs_" & tb.excelWorkBook & "_" & tb.excelSheet & ".txt"
            Else
                path = Module1.logPath & "\" & "Excel_" & currentProfile & "_BetRefs_" & tb.excelWorkBook & "_" & tb.excelSheet & ".txt"
            End If
            ' If the file does not exist, the current list is left unchanged.
            If File.Exists(path) Then
                logRefs.Clear()
                FileOpen(1, path, OpenMode.Input, OpenAccess.Read)
                While Not EOF(1)
                    ' Missing trailing fields default to empty. For example, "123|Win" gives
                    ' marketName "Win", an empty selection and marketId, and ausMarket False.
                    line = Split(LineInput(1), "|")
                    logRef = line(0)
                    If line.Length >= 2 Then
                        marketName = line(1)
                    Else
                        marketName = ""
                    End If
                    If line.Length >= 3 Then
                        selecName = line(2)
                    Else
                        selecName = ""
                    End If
                    If line.Length >= 4 Then
                        ausMarketStr = line(3)
                    Else
                        ausMarketStr = ""
                    End If
                    If line.Length >= 5 Then
                        marketId = line(4)
                    Else
                        marketId = ""
                    End If
                    ' Only an exact "Y" marks an Australian market.
                    If ausMarketStr = "Y" Then
                        ausMarket = True
                    Else
                        ausMarket = False
                    End If
                    addLogRef(logRef, marketId, ausMarket, selecName, marketName)
                End While
                FileClose(1)
            End If
        Catch ex2 As Exception
            logDiagnostic(tb, "Error loading bet references:" & ex2.ToString, Nothing)
        End Try
    End Sub

    Private Sub clearBetOutcomes()
        Try
            If logRefs.Count > 0 Then
                ' The column count starts at 5, becomes 9 with pre-settled columns, and gains 1
                ' more for names.
                Dim colCount As Integer = 5
                If tb.excelIncludePreSettled Then colCount = 9
                If tb.excelIncludeNameInResults Then colCount = colCount + 1
                ' Because the upper bound is colCount, the array has colCount+1 columns. With 3
                ' refs and both options on, it is 3 by 11, matching A2 to row 4, column 11. Its
                ' elements are empty, so the write blanks the cells.
                Dim xlcells(logRefs.Count - 1, colCount)
                Dim xlRange As Object = getXLRange("A2", rowColToExcelRef(logRefs.Count + 1, colCount + 1), "Getting bet results range", xlResultsWS)
                Dim setErr As String = setCells(xlRange, xlcells, "Clearing bet results")
                If setErr <> "" Then
                    logDiagnostic(tb, "Error clearing bet results:" & setErr, Nothing)
                    Exit Sub
                End If
                ' The list is cleared only after the sheet write succeeds, so on failure the
                ' references stay available.
                logRefs.Clear()
                logDiagnostic(tb, "Bet results cleared. Workbook:" & tb.excelWorkBook & ", Worksheet:" & tb.excelSheet, Nothing)
            End If
        Catch ex As Exception
            logDiagnostic(tb, "Error clearing bet results:" & ex.ToString, Nothing)
        End Try
    End Sub

End Class
