' Polls the Betdaq read-only service every ten seconds for selections changed since a sequence
' number and keeps the latest status of each one. Each timer tick sends an asynchronous request.
' Its completion handler copies each returned selection into a BetdaqSelecStatus, stores it by
' market and selection id, and raises seqNr to the highest sequence number seen, which the next
' tick sends. A failed or empty response leaves seqNr unchanged, so the same range is asked for
' again.
Imports Betting_Assistant.betdaq
Public Class BetdaqSelectionStatusTracker
    WithEvents betdaqExch As New ReadOnlyService()
    WithEvents updateTimer As New System.Windows.Forms.Timer()
    Dim seqNr As Long

    Private Class BetdaqSelecStatus
        Public name As String
        Public selecId As Long
        Public displayOrder As Integer
        Public isHidden As Boolean
        Public status As String
        Public selectionResetCount As Integer
        Public cancelOrdersTime As Date
        Public settledTime As Date
        Public result As String
        Public marketId As Long
        Public selectionSequenceNumber As Long
    End Class

    ''' <summary>
    ''' Keyed by market id and selection id joined with an underscore, e.g. market 123 with
    ''' selection 45 gives "123_45".
    ''' </summary>
    Private selecs As New Hashtable

    Public Sub New()
        betdaqExch.ExternalApiHeaderValue = New ExternalApiHeader()
        betdaqExch.ExternalApiHeaderValue.username = userName
        betdaqExch.ExternalApiHeaderValue.version = 2
        betdaqExch.ExternalApiHeaderValue.applicationIdentifier = "RaldadorAssist. 2.0"
        betdaqExch.ExternalApiHeaderValue.languageCode = "en"
        betdaqExch.EnableDecompression = True
        ' The configured server value is inserted straight after "betdaq" in the host name.
        betdaqExch.Url = "https://gbextrader.betdaq" & My.Settings.betdaqServer & "/v2.0/ReadOnlyService.asmx"
        betdaqExch.Timeout = 5000 '5 sec
        updateTimer.Interval = 10000 'ten secs
        seqNr = 1
        updateTimer.Start()
    End Sub

    Private Sub updateTimer_Tick(sender As Object, e As EventArgs) Handles updateTimer.Tick
        Try
            Dim reqSel As New ListSelectionsChangedSinceRequest()
            reqSel.SelectionSequenceNumber = seqNr
            ' Only the request is sent here; the reply is handled in the Completed event below,
            ' and a failure to send is dropped silently.
            betdaqExch.ListSelectionsChangedSinceAsync(reqSel)
        Catch ex As Exception
        End Try
    End Sub

    Private Sub betdaqExch_ListSelectionsChangedSinceCompleted(sender As Object, e As ListSelectionsChangedSinceCompletedEventArgs) Handles betdaqExch.ListSelectionsChangedSinceCompleted
        Try
            Dim selecsResp As ListSelectionsChangedSinceResponse = e.Result
            Dim selecsKey As String

            If Not IsNothing(e.Error) Then Return
            If IsNothing(selecsResp) Then Return
            If IsNothing(selecsResp.Selections) Then Return
            If selecsResp.ReturnStatus.Code <> 0 Then Return

            For Each selec As ListSelectionsChangedSinceResponseItem In selecsResp.Selections
                Dim selecStatus As New BetdaqSelecStatus
                selecStatus.name = selec.Name()
                selecStatus.selecId = selec.Id()
                selecStatus.displayOrder = selec.DisplayOrder()
                selecStatus.isHidden = selec.IsHidden
                selecStatus.status = selec.Status
                selecStatus.cancelOrdersTime = selec.CancelOrdersTime
                ' An unsettled selection has no SettlementInformation entry, so its settled time
                ' and result stay empty.
                If Not IsNothing(selec.SettlementInformation) AndAlso selec.SettlementInformation.Length > 0 Then
                    selecStatus.settledTime = selec.SettlementInformation(0).SettledTime
                    selecStatus.result = selec.SettlementInformation(0).SettlementResultString
                End If
                selecStatus.marketId = selec.MarketId
                selecStatus.selectionSequenceNumber = selec.SelectionSequenceNumber

                selecsKey = selecStatus.marketId.ToString() & "_" & selecStatus.selecId.ToString()
                ' Removing before Add avoids the duplicate-key exception Add would throw, so a
                ' later change to the same selection replaces the stored one.
                If selecs.ContainsKey(selecsKey) Then selecs.Remove(selecsKey)
                selecs.Add(selecsKey, selecStatus)

                ' seqNr keeps the maximum in any arrival order: starting from 100, items at 105
                ' and then 103 leave it at 105.
                If selec.SelectionSequenceNumber > seqNr Then seqNr = selec.SelectionSequenceNumber
            Next
        Catch ex As Exception
            logDiagnostic(Nothing, "ListSelectionsChangedSince processing failed: " & ex.ToString())
        End Try
    End Sub
End Class
