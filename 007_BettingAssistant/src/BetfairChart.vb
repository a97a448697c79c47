' Shows a price ladder grid whose cells are painted by hand, and fills the chart area with either
' a supplied Chart control or, for historic markets, a WebView2 browser. Painting colours each
' cell from the per-row offerType codes, and setRowVisibility shows or hides rows from rowVisible.
' The Load handler reads tb.historicMarket, so tb must be assigned before the form loads. For
' historic markets, each completed navigation injects a right-click script and, on the first pass
' only, writes session cookies and reloads the page.
Imports System.Windows.Forms.DataVisualization.Charting
Imports Microsoft.Web.WebView2.Core
Imports Microsoft.Web.WebView2.WinForms

Public Class BetfairChart

    ''' <summary>
    ''' Holds one code per grid row, indexed like the rows: 0 gives a white fill, 1 light blue and 2
    ''' light pink in the Price, ToBack and ToLay columns. Any other code leaves the cell unfilled,
    ''' but its text is still drawn.
    ''' </summary>
    Public offerType() As Integer
    ''' <summary>
    ''' Entry i sets the visibility of grid row i. If the array is longer than the grid, the loop
    ''' stops at the first missing row, and earlier rows keep their new state.
    ''' </summary>
    Public rowVisible() As Boolean
    ''' <summary>
    ''' While true, every cell is marked handled with nothing drawn, so the grid paints nothing at
    ''' all.
    ''' </summary>
    Public suspendPainting As Boolean
    Public tb As betfairTabPage
    Public WithEvents HistoricChartWebView As New WebView2
    ''' <summary>
    ''' Becomes true once a session cookie is found or injected, so the cookies are written and the
    ''' page reloaded at most once per form.
    ''' </summary>
    Dim loggedIn As Boolean

    Private Sub PricesGrid_CellPainting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellPaintingEventArgs) Handles PricesGrid.CellPainting

        Try
            If suspendPainting Then
                e.Handled = True
                Exit Sub
            End If

            Dim highlightCell As Rectangle = e.CellBounds
            'use a stringformat to right align the text in the cell 
            Using sf As New StringFormat
            sf.Alignment = StringAlignment.Far

            ' Header cells are skipped by comparing their text with the header caption. If e.Value
            ' is Nothing, ToString throws before e.Handled is set, and the grid falls back to its
            ' default painting for that cell.
            If PricesGrid.Columns(e.ColumnIndex).Name = "Price" And Not e.Value.ToString = "Price" Then
                ' A zero value is painted as plain white with no text, so empty price levels show
                ' as blank cells.
                If e.Value <> 0 Then
                    Select Case offerType(e.RowIndex)
                        Case 0
                            e.Graphics.FillRectangle(Brushes.White, highlightCell)
                        Case 1
                            e.Graphics.FillRectangle(Brushes.LightBlue, highlightCell)
                        Case Is = 2
                            e.Graphics.FillRectangle(Brushes.LightPink, highlightCell)

                    End Select

                    ' Drawn without sf, so the text is left aligned, with the regional default
                    ' number of decimals.
                    e.Graphics.DrawString(FormatNumber(e.Value), PricesGrid.Font, Brushes.Black, highlightCell)
                Else
                    e.Graphics.FillRectangle(Brushes.White, highlightCell)
                End If

                e.Graphics.DrawRectangle(Pens.Gray, e.CellBounds)
                e.Handled = True

            End If

            If PricesGrid.Columns(e.ColumnIndex).Name = "ToBack" And Not e.Value.ToString = "To Back" Then
                If e.Value <> 0 Then
                    Select Case offerType(e.RowIndex)
                        Case 0
                            e.Graphics.FillRectangle(Brushes.White, highlightCell)
                        Case 1
                            e.Graphics.FillRectangle(Brushes.LightBlue, highlightCell)
                        Case Is = 2
                            e.Graphics.FillRectangle(Brushes.LightPink, highlightCell)

                    End Select

                    ' FormatNumber(x, 0) rounds to whole units, so 123.6 becomes 124 behind the
                    ' currency symbol, right aligned through sf.
                    e.Graphics.DrawString(currencySymbol & FormatNumber(e.Value, 0), PricesGrid.Font, Brushes.Black, highlightCell, sf)
                Else
                    e.Graphics.FillRectangle(Brushes.White, highlightCell)
                End If

                e.Graphics.DrawRectangle(Pens.Gray, e.CellBounds)
                e.Handled = True

            End If

            If PricesGrid.Columns(e.ColumnIndex).Name = "ToLay" And Not e.Value.ToString = "To Lay" Then
                If e.Value <> 0 Then
                    Select Case offerType(e.RowIndex)
                        Case 0
                            e.Graphics.FillRectangle(Brushes.White, highlightCell)
                        Case 1
                            e.Graphics.FillRectangle(Brushes.LightBlue, highlightCell)
                        Case Is = 2
                            e.Graphics.FillRectangle(Brushes.LightPink, highlightCell)

                    End Select
                    e.Graphics.DrawString(currencySymbol & FormatNumber(e.Value, 0), PricesGrid.Font, Brushes.Black, highlightCell, sf)
                Else
                    e.Graphics.FillRectangle(Brushes.White, highlightCell)
                End If
                e.Graphics.DrawRectangle(Pens.Gray, e.CellBounds)
                e.Handled = True
            End If
            ' Traded cells ignore offerType and always use a white fill.
            If PricesGrid.Columns(e.ColumnIndex).Name = "Traded" And Not e.Value.ToString = "Traded" Then
                If e.Value <> 0 Then
                    e.Graphics.FillRectangle(Brushes.White, highlightCell)
                    e.Graphics.DrawString(currencySymbol & FormatNumber(e.Value, 0), PricesGrid.Font, Brushes.Black, highlightCell, sf)
                Else
                    e.Graphics.FillRectangle(Brushes.White, highlightCell)

                End If
                e.Handled = True
                e.Graphics.DrawRectangle(Pens.Gray, e.CellBounds)

            End If
            ' SP backers' stake uses a fixed light blue, and layers' liability below uses light
            ' pink, whatever the row's offerType.
            If PricesGrid.Columns(e.ColumnIndex).Name = "BackersStake" And Not e.Value.ToString = "SP Backers' Stake" Then
                If e.Value <> 0 Then
                    e.Graphics.FillRectangle(Brushes.LightBlue, highlightCell)
                    e.Graphics.DrawString(currencySymbol & FormatNumber(e.Value, 0), PricesGrid.Font, Brushes.Black, highlightCell, sf)
                Else
                    e.Graphics.FillRectangle(Brushes.White, highlightCell)
                End If
                e.Handled = True
                e.Graphics.DrawRectangle(Pens.Gray, e.CellBounds)
            End If

            If PricesGrid.Columns(e.ColumnIndex).Name = "LayersLiability" And Not e.Value.ToString = "SP Layers' Liability" Then
                If e.Value <> 0 Then
                    e.Graphics.FillRectangle(Brushes.LightPink, highlightCell)
                    e.Graphics.DrawString(currencySymbol & FormatNumber(e.Value, 0), PricesGrid.Font, Brushes.Black, highlightCell, sf)
                Else
                    e.Graphics.FillRectangle(Brushes.White, highlightCell)
                End If
                e.Handled = True
                e.Graphics.DrawRectangle(Pens.Gray, e.CellBounds)
            End If
            End Using
        Catch ex As Exception

        End Try
    End Sub

    Public Sub setRowVisibility()
        Try
            ' The current cell is cleared first because DataGridView refuses to hide the row that
            ' holds the current cell.
            PricesGrid.CurrentCell = Nothing
            For i = 0 To rowVisible.Length - 1
                PricesGrid.Rows(i).Visible = rowVisible(i)
            Next
        Catch ex As Exception

        End Try
    End Sub


    Private Sub PricesGrid_DataError(sender As Object, e As DataGridViewDataErrorEventArgs) Handles PricesGrid.DataError
        ' Suppresses the grid's exception dialog and only logs the error text.
        e.ThrowException = False
        logDiagnostic(Nothing, e.Exception.ToString, Nothing)

    End Sub

    Private Sub BetfairChart_Load(sender As Object, e As EventArgs) Handles MyBase.Load


        If tb.historicMarket Then
            ChartPicture.Visible = False
            InverseAxis.Visible = False
            Label7.Visible = False
            ' The initialisation is not awaited, so Load returns before CoreWebView2 exists. The
            ' navigation handler is where that object is first used.
            HistoricChartWebView.EnsureCoreWebView2Async(webView2Environment)
            HistoricChartWebView.Location = ChartPicture.Location
            HistoricChartWebView.Size = ChartPicture.Size
            Panel3.Controls.Add(HistoricChartWebView)

        Else
            ' For live markets, the chart is inserted later through addChart.
            ChartPicture.Visible = False

        End If


    End Sub

    ''' <summary>
    ''' ChartPicture serves as a layout placeholder: the chart takes its position and size inside
    ''' Panel3.
    ''' </summary>
    Public Sub addChart(chart As Chart)
        Panel3.Controls.Add(chart)
        chart.Location = ChartPicture.Location
        chart.Size = ChartPicture.Size
    End Sub

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub
    Private Async Sub historicChartWebView_NavigationCompleted(ByVal sender As Object, ByVal e As CoreWebView2NavigationCompletedEventArgs) Handles HistoricChartWebView.NavigationCompleted
        ' Execute JavaScript to disable context menu
        Await HistoricChartWebView.CoreWebView2.ExecuteScriptAsync("
        document.addEventListener('contextmenu', function(event) {
            if (event.target.tagName === 'CANVAS') {
                event.preventDefault(); // Prevent default context menu
                window.chrome.webview.postMessage('CanvasRightClick');
            }
        });
    ")

        Dim newCookie As String = "1"
        ' ExecuteScriptAsync returns a JSON-encoded result, so the cookie string comes back
        ' quoted. InStr only tests for the substring, and any nonzero position counts as found.
        Dim foundCookie As String = Await HistoricChartWebView.ExecuteScriptAsync("document.cookie;")
        If InStr(foundCookie, "sessionToken") Then loggedIn = True

        If loggedIn = False Then
            ' The flag is set before the awaits, so the NavigationCompleted raised by the reload
            ' below finds loggedIn true and does not inject the cookies again.
            loggedIn = True
            newCookie = Await HistoricChartWebView.ExecuteScriptAsync("document.cookie='sessionToken=" & HistoricalCharts.loginToken & "';")
            newCookie = Await HistoricChartWebView.ExecuteScriptAsync("document.cookie='vendorClientId=" & HistoricalCharts.vendorClientId & "';")

            'then reload the webview

            HistoricChartWebView.CoreWebView2.Reload()

        End If

    End Sub
End Class
