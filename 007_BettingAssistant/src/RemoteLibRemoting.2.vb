Imports IRemoteLib

Partial Public Class RemoteLibRemoting

    ''' <summary>
    ''' Background half of getAllTradedVolume: fetches the traded volumes of the market and hands
    ''' them, with the request's result code, to every getAllTradedVolumeComplete listener.
    ''' </summary>
    Private Sub getAllTradedVolumeThread(ByVal thP As getAllTradedVolumeParams)
        Try
            Dim result As String = ""
            exchAPI.getPrices(thP.marketId, False, False, True, Nothing, 30000, result, 3, True, thP.historicMarket, Nothing)

            SyncLock callBackSync
                For count As Integer = 0 To getAllTradedVolumeCompleteCallBack_.Count - 1
                    Try
                        getAllTradedVolumeCompleteCallBack_(count).Invoke(exchAPI.tradedVolumeString, result)
                        removeCallBackError("getAllTradedVolumeComplete")
                    Catch ex As Exception
                        logCallBackError("getAllTradedVolumeComplete", ex.ToString)
                    End Try
                Next
            End SyncLock
        Catch ex As Exception
            logDiagnostic(Nothing, ex.ToString, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Background half of getMarketDepth: the depth is read the way the waiting call reads it
    ''' (from the price stream when prices are streamed, else by a fresh request) and handed, with
    ''' the result code, to every getMarketDepthComplete listener.
    ''' </summary>
    Private Sub getMarketDepthThread(ByVal thP As getMarketDepthParams)
        Try
            Dim result As String = "", depth As String

            If My.Settings.streamPrices Then
                depth = exchAPI.bfStream.getMarketDepthString(thP.marketId)
                result = "OK"
            Else
                exchAPI.getPrices(thP.marketId, False, True, False, Nothing, 30000, result, 3, False, thP.historicMarket, Nothing)
                depth = exchAPI.marketDepthString
            End If

            SyncLock callBackSync
                For count As Integer = 0 To getMarketDepthCompleteCallBack_.Count - 1
                    Try
                        getMarketDepthCompleteCallBack_(count).Invoke(depth, result)
                        removeCallBackError("getMarketDepthComplete")
                    Catch ex As Exception
                        logCallBackError("getMarketDepthComplete", ex.ToString)
                    End Try
                Next
            End SyncLock
        Catch ex As Exception
            logDiagnostic(Nothing, ex.ToString, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Tells the betPlaced listener at callBackIndex the result of one bet. Runs on its own thread
    ''' without callBackSync, so a slow client holds up no other notification.
    ''' </summary>
    Private Sub betPlacedCallBackThread(ByVal res As betCallBackStruc)
        Try
            betPlacedCallBack_(res.callBackIndex).Invoke(res.betId, res.selecId, res.avgPriceMatched, res.sizeMatched, res.resultCode, res.token, res.tabIndex)
            removeCallBackError("betPlaced")
        Catch ex As Exception
            logCallBackError("betPlaced", ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Runs the Excel triggers of every tab linked to the given workbook and worksheet (triggers
    ''' only: prices are not written).
    ''' </summary>
    Private Sub processExcelTriggersCOM(ByVal workbookName As String, ByVal worksheetName As String)
        For Each page As TabPage In MainForm.TabControl1.TabPages
            If TypeOf page Is betfairTabPage Then
                Dim tP As betfairTabPage = page
                If Not IsNothing(tP.xl) AndAlso tP.excelWorkBook = workbookName AndAlso tP.excelSheet = worksheetName Then
                    tP.xl.requestRefresh(True)
                End If
            End If
        Next
    End Sub

End Class
