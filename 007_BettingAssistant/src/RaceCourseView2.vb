' Shows a course map page in an embedded WebView2 and keeps it in step with the shared Total
' Performance Data feed. Each tpdUpdated event copies the display settings and the current best
' back and lay prices onto the market, then posts the whole market to the page as JSON. The page
' posts hover and odds-button messages back. A hover records the horse's selectionId and gets an
' odds reply, and a later button click finds that horse's row in the tab's BetsData and clicks a
' custom price column. Nothing is posted until the first navigation completes and captures
' coreWeb.
Option Explicit On

Imports Microsoft.Web.WebView2.WinForms
Imports Microsoft.Web.WebView2.Core
Imports System.Runtime.InteropServices
Imports Newtonsoft.Json

Public Class RaceCourseView2

    ''' <summary>
    ''' The caller must assign bfEventNode and tb before Load runs: Load looks up the course from
    ''' bfEventNode, and the odds and bet code read prices and rows from tb.
    ''' </summary>
    Public bfEventNode As eventTreeNode
    Public tpdMarket As TPDMarket
    Public tb As betfairTabPage

    Public WithEvents web As New WebView2
    ''' <summary>
    ''' Stays Nothing until the first NavigationCompleted, so any update or reply that arrives
    ''' earlier is dropped.
    ''' </summary>
    Dim coreWeb As CoreWebView2
    ''' <summary>
    ''' Starts True so that no position is saved until restoreWindowPosition has run; in embedded
    ''' pars-chart mode that never happens, so the embedded map never saves its position.
    ''' </summary>
    Dim ignoreSizeChange As Boolean = True
    ''' <summary>
    ''' Latest market from tpdUpdated; the hover handler looks runners up in it by saddle cloth.
    ''' </summary>
    Dim market_ As TPDMarket
    ''' <summary>
    ''' Set on each hover and read by the bet buttons, so a click acts on the last horse hovered; it
    ''' is 0 before any hover.
    ''' </summary>
    Dim currentSelectionId As Integer

    Private Structure HorseHoverMessage
        Public msgType As String
        Public saddleCloth As String
    End Structure

    Private Structure OddsMessage
        Public msgType As String
        Public saddleCloth As String
        Public horseName As String
        Public backOdds As String
        Public layOdds As String
    End Structure

    Private Structure OsddsButtonClickedMessage
        Public msgType As String
        Public oddsType As String
    End Structure

    ''' <summary>
    ''' Settings are copied onto the market before it is serialized, so the page gets its display
    ''' options in the same message as the runners. rotateMap is the inverse of tpdRotateHorses.
    ''' </summary>
    Private Sub tpdUpdated(market As TPDMarket)
        Try
            market_ = market

            market.displayFurlongs = My.Settings.tpdDisplayFurlongGridOnMap
            market.displayFinishLine = My.Settings.tpdShowFinishLine
            market.displayFurlongMarkers = My.Settings.tpdShowFurlongMarkersOnMap
            market.rotateMap = Not My.Settings.tpdRotateHorses
            ' Odds buttons are shown when either custom column number is set, for example back 0
            ' and lay 2 gives True.
            market.displayOddsButtons = My.Settings.tpdBackButtonCC > 0 Or My.Settings.tpdLayButtonCC > 0
            updateOdds(market)
            
            Dim json As String = JsonConvert.SerializeObject(market, Formatting.None)
            If web.IsDisposed Then Exit Sub
            ' Invoke runs the post on MainForm's UI thread.
            If Not IsNothing(coreWeb) Then MainForm.Invoke(Sub() coreWeb.PostWebMessageAsJson(json))
        Catch ex As Exception
            logDiagnostic(Nothing, ex.ToString, Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' Runners are re-keyed by selectionId because market.runners is keyed by saddle cloth. A
    ''' duplicate selectionId makes Add throw, and the empty Catch then leaves every runner's odds
    ''' unchanged.
    ''' </summary>
    Private Sub updateOdds(market As TPDMarket)
        
        Try
            
            Dim crossMatching As Boolean = My.Settings.crossMatching And tb.isCrossMatched
            Dim runnerMapping As New Dictionary(Of Integer, TPDRunner)
            For Each r As TPDRunner In market.runners.Values
                runnerMapping.Add(r.selectionId, r)
            Next

            ' Horse racing markets use the cross-matched prices only once they are in play.
            If tb.horseRacing And Not tb.marketPricesDecomp.marketInPlay Then crossMatching = False

            Dim runnerInfo As String()

            If crossMatching Then
                runnerInfo = tb.marketPricesDecomp.runnerInfoV
            Else
                runnerInfo = tb.marketPricesDecomp.runnerInfo
            End If

            If IsNothing(runnerInfo) Then Exit Sub

            ' Each entry splits on "|" into selection, back and lay fields, and each field splits
            ' on "~". For "123~a|2.5~10|2.6~8", selection 123 gets getVal("2.5") as back odds and
            ' getVal("2.6") as lay odds.
            For ri As Integer = 0 To runnerInfo.Length - 1
                Dim ra() = Split(runnerInfo(ri), "|")
                Dim selectionId As String = Split(ra(0), "~")(0)
                Dim back() = Split(ra(1), "~")
                Dim lay() = Split(ra(2), "~")


                ' Prices for selections not in the TPD market are ignored.
                If runnerMapping.ContainsKey(CInt(selectionId)) Then
                    Dim r As TPDRunner = runnerMapping(CInt(selectionId))
                    r.backOdds = CStr(getVal(back(0)))
                    r.layOdds = CStr(getVal(lay(0)))
                End If

            Next
        Catch

        End Try

    End Sub

    ''' <summary>
    ''' The feed handler is removed first, so it is detached even when coreWeb is still Nothing and
    ''' the second line throws.
    ''' </summary>
    Private Sub RaceCourseView2_Closed(sender As Object, e As EventArgs) Handles Me.Closed
        Try
            RemoveHandler TotalPerformanceData.tpdUpdated, AddressOf tpdUpdated
            RemoveHandler coreWeb.ContextMenuRequested, AddressOf DisableContextMenu
        Catch

        End Try
    End Sub

    ''' <summary>
    ''' A saved width of 0 means no position has been stored yet. ignoreSizeChange stays True while
    ''' Location and Size are set, so the resulting events do not save half-restored values.
    ''' </summary>
    Public Sub restoreWindowPosition()
        Try
            If My.Settings.tpdWindowW > 0 Then
                ignoreSizeChange = True
                Me.StartPosition = FormStartPosition.Manual
                Me.Location = New System.Drawing.Point(My.Settings.tpdWindowX, My.Settings.tpdWindowY)
                Me.Size = New System.Drawing.Size(My.Settings.tpdWindowW, My.Settings.tpdWindowH)
                If Not checkFormIsOnScreen(Me) Then Me.Location = New System.Drawing.Point(0, 0)
                ' Oversized windows are shrunk to 50 pixels less than the main form, e.g. main
                ' width 1200 and saved width 1500 gives 1150.
                If Me.Width > MainForm.Width Then Me.Width = MainForm.Width - 50
                If Me.Height > MainForm.Height Then Me.Height = MainForm.Height - 50
            End If
            ignoreSizeChange = False
        Catch

        End Try

    End Sub

    Private Sub saveWindowPosition()
        Try
            ' Minimized positions are not saved, so the restored window does not reopen at the
            ' minimized coordinates.
            If ignoreSizeChange OrElse Me.WindowState = FormWindowState.Minimized Then Exit Sub
            My.Settings.tpdWindowX = Me.Location.X
            My.Settings.tpdWindowY = Me.Location.Y
            My.Settings.tpdWindowW = Me.Size.Width
            My.Settings.tpdWindowH = Me.Size.Height
            My.Settings.Save()
        Catch
        End Try
    End Sub

    Private Sub RaceCourseView2_Load(sender As Object, e As EventArgs) Handles Me.Load

        setWindowTitleDarkMode(Me.Handle)

        Dim c As tpdCourse = exchAPI.tpdStream.getTpdCourse(bfEventNode)

        ' In pars-chart mode the form sits inside RaceCourseViewWithParsChart, so its own caption
        ' and buttons are removed, and its saved position is not restored.
        If My.Settings.tpdParsChartLocation > 0 And My.Settings.tpdDisplayParsChart Then
            Me.Text = ""
            Me.ControlBox = False
            Me.MaximizeBox = False
            Me.MinimizeBox = False
            Select Case My.Settings.tpdParsChartLocation
                ' For locations 2 and 3 the border is also removed; 1 and 4 keep it.
                Case 2, 3
                    Me.FormBorderStyle = FormBorderStyle.None
                Case Else
            End Select
        Else

            Me.restoreWindowPosition()
            Me.Text = bfEventNode.ToString
        End If

        web.Dock = DockStyle.Fill
        web.EnsureCoreWebView2Async(webView2Environment)
        ' Without a course match the WebView is given no source.
        If Not IsNothing(c) Then web.Source = New Uri("https://www.raldador-software.co.uk/Betting_Assistant/TPD/tpd_map?code=" & c.courseCode & "&mapStyle=" & CStr(My.Settings.tpdMapType))
        Me.Controls.Add(web)

        Me.SetStyle(ControlStyles.OptimizedDoubleBuffer, True)
        Me.UpdateStyles()
        recurseControls(Me)
        ' The handler is attached last, so updates reach only a form that has finished loading.
        AddHandler TotalPerformanceData.tpdUpdated, AddressOf tpdUpdated


    End Sub
    Private Sub recurseControls(c As Control)
        For Each cc As Control In c.Controls
            SetDoubleBuffered(cc)
            recurseControls(cc)
        Next
    End Sub

    ''' <summary>
    ''' DoubleBuffered is protected on Control, so it is set through reflection. The property is
    ''' taken from this form's type and applied to each child control.
    ''' </summary>
    Private Sub SetDoubleBuffered(c As Control)
        Dim prop As System.Reflection.PropertyInfo = Me.GetType().GetProperty("DoubleBuffered", System.Reflection.BindingFlags.Instance Or System.Reflection.BindingFlags.NonPublic)
        prop.SetValue(c, True, Nothing)
    End Sub


    Private Sub web_NavigationCompleted(sender As Object, e As CoreWebView2NavigationCompletedEventArgs) Handles web.NavigationCompleted
        Try
            ' The IsNothing(coreWeb) test keeps later navigations from adding the context menu
            ' handler again.
            If Not IsNothing(web.CoreWebView2) And IsNothing(coreWeb) Then
                coreWeb = web.CoreWebView2
                AddHandler coreWeb.ContextMenuRequested, AddressOf DisableContextMenu
            End If
        Catch

        End Try
    End Sub

    ''' <summary>
    ''' Suppresses the browser context menu for every user except one named account.
    ''' </summary>
    Private Sub DisableContextMenu(sender As Object, e As CoreWebView2ContextMenuRequestedEventArgs)
        If userName <> "TelroDor" Then
            e.Handled = True
        End If
    End Sub

    Private Sub RaceCourseView2_SizeChanged(sender As Object, e As EventArgs) Handles Me.SizeChanged
        saveWindowPosition()
    End Sub

    Private Sub RaceCourseView2_LocationChanged(sender As Object, e As EventArgs) Handles Me.LocationChanged
        saveWindowPosition()
    End Sub

    Private Sub web_WebMessageReceived(sender As Object, e As CoreWebView2WebMessageReceivedEventArgs) Handles web.WebMessageReceived
        Try
            Dim json As String = e.WebMessageAsJson
            ' Odds-button messages are handled here, and then still go through the hover parsing
            ' below.
            If InStr(json, "oddsButtonClicked") <> 0 Then
                processOddsButtonClicked(json)
            End If
           
            Dim m As HorseHoverMessage = JsonConvert.DeserializeObject(Of HorseHoverMessage)(json)

            Dim runner As TPDRunner = Nothing
            ' If no market has arrived yet, market_ is Nothing and the exception is caught. An
            ' unknown saddle cloth gets no reply and leaves currentSelectionId unchanged.
            If market_.runners.ContainsKey(m.saddleCloth) Then
                runner = market_.runners(m.saddleCloth)
                currentSelectionId = runner.selectionId
                Dim om As New OddsMessage
                om.msgType = "odds"
                om.saddleCloth = m.saddleCloth
                om.horseName = runner.horseName
                om.backOdds = runner.backOdds
                om.layOdds = runner.layOdds
                Dim omj As String = JsonConvert.SerializeObject(om, Formatting.None)
                If Not IsNothing(coreWeb) Then coreWeb.PostWebMessageAsJson(omj)
            End If

        Catch

        End Try
    End Sub

    Private Sub processOddsButtonClicked(json As String)
        Try
            Dim obcm As OsddsButtonClickedMessage = JsonConvert.DeserializeObject(Of OsddsButtonClickedMessage)(json)
            If obcm.oddsType = "back" Then
                placeBackBet()
            ElseIf obcm.oddsType = "lay" Then
                placeLayBet()
            End If
        Catch ex As Exception
            logDiagnostic(Nothing, ex.ToString, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' A column number of 0 disables the button. Otherwise the first BetsData row whose selectionId
    ''' matches the last hovered horse is clicked in column "custom" plus the number, e.g. 3 gives
    ''' "custom3". Nothing happens when no row matches.
    ''' </summary>
    Private Sub placeBackBet()
        Try
            If My.Settings.tpdBackButtonCC = 0 Then Exit Sub

            Dim row As Integer = -1
            For i As Integer = 0 To tb.BetsData.Rows.Count - 1
                If tb.BetsData.Rows(i)("selectionId") = currentSelectionId Then
                    row = i
                    Exit For
                End If
            Next
            If row <> -1 Then tb.ClickPrices("custom" & My.Settings.tpdBackButtonCC, row, False)
        Catch

        End Try
    End Sub

    ''' <summary>
    ''' Works the same way as placeBackBet, using tpdLayButtonCC.
    ''' </summary>
    Private Sub placeLayBet()
        Try
            If My.Settings.tpdLayButtonCC = 0 Then Exit Sub

            Dim row As Integer = -1
            For i As Integer = 0 To tb.BetsData.Rows.Count - 1
                If tb.BetsData.Rows(i)("selectionId") = currentSelectionId Then
                    row = i
                    Exit For
                End If
            Next
            If row <> -1 Then tb.ClickPrices("custom" & My.Settings.tpdLayButtonCC, row, False)
        Catch

        End Try
    End Sub


End Class
