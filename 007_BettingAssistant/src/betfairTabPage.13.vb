' Copies Excel link options from an excelConnectionInfo and from My.Settings into this tab's
' fields, and finds an open tab by its reuse index. connectExcel creates the tab's Excel helper on
' first use and resets its logged references. Only a non-empty sheet name turns the link on.
' getReuseTab searches the main form's tab pages and returns Nothing when it finds no match.
Imports System.Data.SqlClient
Imports Microsoft.Web.WebView2.Core
Imports Newtonsoft.Json.Linq
Imports System.Data.OleDb

Partial Public Class betfairTabPage
    Inherits System.Windows.Forms.TabPage


  Friend Sub connectExcel(excelConn As excelConnectionInfo)
    Try
      Module1.logDiagnostic(Nothing, "Excel logging activated.", Nothing)
      excelLogMyBets = My.Settings.excelLogCurrentBets
      excelExportQuickPick = My.Settings.excelExportQuickPick
      enableTriggeredBetting = My.Settings.enableTriggeredBetting
      autoSelectClearsTriggers = excelConn.autoSelectClearsTriggers
      manualSelectClearsTriggers = excelConn.manualSelectClearsTriggers
      clearTriggerClearsOdds = excelConn.clearTriggerClearsOdds

      ' Race card numbers are switched off here whatever the settings say;
      ' includeRaceCardNrInExcel is read separately below.
      showRaceCardNrsInExcel = False
      excelCell = excelConn.excelCell
      ' The helper is created once per tab and linked back to this tab, so later connects reuse
      ' the same object.
      If IsNothing(xl) Then
        xl = New Excel
        xl.tb = Me
      End If
      excelSheet = excelConn.excelSheet
      resultsSheet = excelConn.resultsSheet
      logResults = excelConn.logResults
      If logResults Then Module1.logDiagnostic(Nothing, "Results worksheet:" & resultsSheet, Nothing)
      excelWorkBook = excelConn.excelWorkBook
      excelFileName = excelConn.excelFileName
      loadExcelLogRefs = False

      excelUpdateTriggerAppendsN = My.Settings.updateTriggerAppendsN
      excelPlacePandL = My.Settings.excelPlaceMarketPandL
      excelWinPandL = My.Settings.excelWinMarketPandL
      excelIncludePreSettled = My.Settings.includePreSettledInfoInExcelBetResults
      Module1.logDiagnostic(Nothing, "Include pre-settled in results:" & excelIncludePreSettled, Nothing)

      includeSPInExcel = My.Settings.includeSPInExcel
      includeRaceCardNrInExcel = My.Settings.includeRaceCardNrInExcel
      includeFormInExcel = My.Settings.includeFormInExcel
      includeDaysSinceLastRunInExcel = My.Settings.includeDaysSinceLastRunInExcel
      includeJockeyInExcel = My.Settings.includeJockeyInExcel

      includeTrainerInExcel = My.Settings.includeTrainerInExcel
      includeAgeWeightInExcel = My.Settings.includeAgeWeightInExcel
      includeJockeyClaimInExcel = My.Settings.includeJockeyClaimInExcel
      includeWearingInExcel = My.Settings.includeWearingInExcel
      includeStallDrawInExcel = My.Settings.includeStallDrawInExcel
      includeOffsetMatchedFlagInExcel = My.Settings.includeOffsetMatchedFlagInExcel
      includeOffsetBetRefsInExcel = My.Settings.includeOffsetBetRefsInExcel

      includeOwnerInExcel = My.Settings.includeOwnerInExcel
      includeBredInExcel = My.Settings.includeBredInExcel
      includeDamInExcel = My.Settings.includeDamInExcel
      includeSireInExcel = My.Settings.includeSireInExcel
      includeDamSireInExcel = My.Settings.includeDamSireInExcel
      includeColourSexInExcel = My.Settings.includeColourSexInExcel
      includeOfficialRatingInExcel = My.Settings.includeOfficialRatingInExcel
      includeForecastPriceInExcel = My.Settings.includeForecastPriceInExcel
      includeAvgLastMatchedPriceInExcel = My.Settings.includeAvgLastMatchedInExcel
      includeSelecIdInExcel = My.Settings.includeSelecIDInExcel
      includeSilksURLInExcel = My.Settings.includeSilksURLInExcel
      includeSilksDescInExcel = My.Settings.includeSilksDescInExcel
      includeLevelProfitInExcel = My.Settings.includeLevelProfitInExcel
      includeTennisScoresInExcel = My.Settings.includeTennisScoresInExcel
      includeRaceStatusInExcel = My.Settings.includeRaceStatusInExcel
      includeResultInExcel = My.Settings.includeResultInExcel
      includeGoingInExcel = My.Settings.includeGoingInExcel
      includeTPDInExcel = My.Settings.includeTPDInExcel

      includeDogMFInExcel = My.Settings.includeDogMFInExcel

      excelBelowMinBetBatchSize = My.Settings.excelBelowMinBetBatchSize
      excelUpdateBatchSize = My.Settings.updateExcelBetsBatchSize
      ' Clearing logRefs means references logged under an earlier connection are not carried over
      ' into the new one.
      xl.logRefs.Clear()

      xl.firstRefreshAfterLinked = True
      ' An empty sheet name leaves xlLinkActive as it was, so connecting without a sheet does not
      ' switch the link on.
      If excelSheet <> "" Then
        xlLinkActive = True
        ' With no market selected, the closed-market refresh is marked as already done.
        If currentMarket = "No market" Then
          closedMarketRefreshed = True
        End If
        updateMyBetsFailed = True
      End If
      ' If an exception is raised part way through, the fields assigned before it keep their new
      ' values and later ones keep their old values, with no error reported.
      showBalanceInExcel = excelConn.showBalanceInExcel
      excelAutoSelectFirstMarket = My.Settings.excelAutoSelectFirstMarket

    Catch ex As Exception
    End Try
  End Sub

  ''' <summary>
  ''' Returns the first tab whose reuseTabIndex equals idx, scanning tab pages in order.
  ''' </summary>
  Private Function getReuseTab(idx As Integer) As betfairTabPage
    Try
      ' With a single tab nothing is searched, so Nothing comes back even if that tab matches.
      If MainForm.TabControl1.TabCount > 1 Then
        Dim btp As betfairTabPage
        For i = 0 To MainForm.TabControl1.TabCount - 1
          ' If a page is not a betfairTabPage, the assignment throws, the search stops, and the
          ' function falls through to Nothing.
          btp = MainForm.TabControl1.TabPages(i)
          If btp.reuseTabIndex = idx Then
            Return btp
          End If
        Next
      End If
    Catch ex As Exception
    End Try
    ' Reached when there is no match, when only one tab is open, or after any exception.
    Return Nothing
  End Function
End Class
