Imports System.Globalization
Imports System.Reflection
Imports System.Threading
Imports Microsoft.Web.WebView2.Core
Imports Newtonsoft.Json

''' <summary>
''' The program's globals: the main window, the session's values, the diagnostic log, the
''' exchange's odds ladder and the helpers that every form and grid shares.
''' </summary>
Public Module Module1

#Region "Result and error codes"

    ''' <summary>
    ''' OK is 0: callers test a result code against 0 as well as against OK.
    ''' </summary>
    Public Enum PlaceBetsErrorEnum
        OK = 0
        API_ERROR
        EVENT_SUSPENDED
    End Enum

    Public Enum PlaceBetsResultEnum
        OK = 0
        BET_IN_PROGRESS
        CANNOT_ACCEPT_BET
        EXPOSURE_OR_AVAILABLE_BALANCE_EXCEEDED
        INVALID_SELECTION
    End Enum

    Public Enum UpdateBetsErrorEnum
        OK = 0
        API_ERROR
        ACCOUNT_SUSPENDED
        BBM_DAEMON_NOT_AVAILABLE
        FROM_COUNTRY_FORBIDDEN
        INVALID_MARKET_ID
        MARKET_STATUS_INVALID
    End Enum

    Public Enum UpdateBetsResultEnum
        OK = 0
        BET_CANCELLED_REMAINING_UNMATCHED
        NEW_BET_SUBMITTED_SUCCESSFULLY
        PERSISTENCE_MODIFICATION_SUCCESS
        OK_REMAINING_CANCELLED
        REMAINING_SIZE_CANCELLED
        CANCELLED_NOT_PLACED
        BET_IN_PROGRESS
        BET_TAKEN_OR_LAPSED
        BET_CANNOT_BE_ACCEPTED
        RUNNER_REMOVED
        LOSS_LIMIT_EXCEEDED
        EXCEEDED_EXPOSURE_OR_AVAILABLE_TO_BET_BALANCE
        INVALID_BET_ID
        INVALID_PRICE
        INVALID_SIZE
        INVALID_PROFIT_RATIO
        BSP_BETTING_NOT_ALLOWED
        BSP_INVALID_PERSISTENCE
        BSP_INVALID_PRICE_LIMIT
        UNKNOWN_ERROR
    End Enum

    Public Enum CancelBetsErrorEnum
        OK = 0
    End Enum

    Public Enum CancelBetsResultEnum
        OK = 0
        REMAINING_CANCELLED
        TAKEN_OR_LAPSED
        UNKNOWN_ERROR
    End Enum

    Public Enum GetBetErrorEnum
        OK = 0
        API_ERROR
    End Enum

    Public Enum GetExchBetErrorEnum
        OK = 0
    End Enum

    Public Enum GetMarketErrorEnum
        OK = 0
        API_ERROR
    End Enum

    Public Enum GetMarketProfitAndLossErrorEnum
        OK = 0
        API_ERROR
    End Enum

    Public Enum GetAccountFundsErrorEnum
        OK = 0
        API_ERROR
    End Enum

    ''' <summary>
    ''' The values of betfairTabPage.betfairInterfaceType. Internet (0) is the grid interface.
    ''' </summary>
    Public Enum BetFairInterFaceTypeEnum As Byte
        Internet = 0
    End Enum

#End Region

#Region "Program and session"

    Private mainFormInstance As Main

    ''' <summary>
    ''' The one Main window, the main form of My.Application. My.Forms and My.Application keep one
    ''' copy a thread, so a worker thread finds the window in Application.OpenForms instead, which
    ''' all threads share. Before Main has loaded this is Nothing on a worker thread.
    ''' </summary>
    Public ReadOnly Property MainForm As Main
        Get
            If IsNothing(mainFormInstance) Then
                For Each f As Form In Application.OpenForms
                    If TypeOf f Is Main Then
                        mainFormInstance = CType(f, Main)
                        Exit For
                    End If
                Next
            End If
            If IsNothing(mainFormInstance) Then Return CType(My.Application.ApplicationContext.MainForm, Main)
            Return mainFormInstance
        End Get
    End Property

    ''' <summary>
    ''' Root namespace of the program, the prefix of its embedded resources.
    ''' </summary>
    Public ReadOnly appNameSpace As String = GetType(Module1).Namespace

    ''' <summary>
    ''' The version of this build; the published version line is compared with it.
    ''' </summary>
    Public ReadOnly Property programVersion As String
        Get
            Return My.Application.Info.Version.ToString
        End Get
    End Property

    ''' <summary>
    ''' One program serves each exchange, so each edition shows the version of this build.
    ''' </summary>
    Public ReadOnly Property programVersionBetfair As String
        Get
            Return programVersion
        End Get
    End Property

    Public ReadOnly Property programVersionBetdaq As String
        Get
            Return programVersion
        End Get
    End Property

    Public ReadOnly Property programVersionMatchbet As String
        Get
            Return programVersion
        End Get
    End Property

    ''' <summary>
    ''' Base of the instance mutex names: "Local\" &amp; mutexName &amp; "_" &amp; profile.
    ''' </summary>
    Public ReadOnly Property mutexName As String
        Get
            Return My.Application.Info.AssemblyName
        End Get
    End Property

    ''' <summary>
    ''' Held by each running copy; Splash counts the copies with it.
    ''' </summary>
    Public instanceCountSemaphore As Semaphore
    Public appInstanceCount As Integer

    ''' <summary>
    ''' The settings profile in use. It is the settings provider's own profile name, so changing it
    ''' changes the file the settings are read from and saved to.
    ''' </summary>
    Public Property currentProfile As String
        Get
            Return PortableSettingsProvider.profileName
        End Get
        Set(value As String)
            PortableSettingsProvider.profileName = value
        End Set
    End Property

    ''' <summary>
    ''' The logged-in user.
    ''' </summary>
    Public userName As String = ""

    ''' <summary>
    ''' Set by Main.checkRegistration. A daysLeft of -1 means the subscription could not be read.
    ''' </summary>
    Public registered As Boolean
    Public daysLeft As Integer = -1
    Public subexpired As Boolean
    Public historicalDataSubExpired As Boolean
    Public historicalSubDaysLeft As Integer

    Private sessionCurrency_ As String = ""
    Private currencySymbol_ As String = ""

    ''' <summary>
    ''' ISO code of the account's currency, for example "GBP". Setting it sets currencySymbol.
    ''' </summary>
    Public Property sessionCurrency As String
        Get
            Return sessionCurrency_
        End Get
        Set(value As String)
            sessionCurrency_ = value
            currencySymbol_ = getCurrencySymbol(value)
        End Set
    End Property

    ''' <summary>
    ''' The symbol of the session's currency, for example "£" for GBP; "" before it is known.
    ''' </summary>
    Public ReadOnly Property currencySymbol As String
        Get
            Return currencySymbol_
        End Get
    End Property

    ''' <summary>
    ''' The symbol of the first region that uses the ISO code; the code itself if none does.
    ''' </summary>
    Private Function getCurrencySymbol(ByVal isoCode As String) As String
        If String.IsNullOrEmpty(isoCode) Then Return ""
        For Each c As CultureInfo In CultureInfo.GetCultures(CultureTypes.SpecificCultures)
            Try
                Dim region As New RegionInfo(c.Name)
                If String.Equals(region.ISOCurrencySymbol, isoCode, StringComparison.OrdinalIgnoreCase) Then Return region.CurrencySymbol
            Catch ex As ArgumentException
            End Try
        Next
        Return isoCode
    End Function

    ''' <summary>
    ''' The exchange's limits for the session's currency: a bet below sessMinStake is accepted only
    ''' if its stake times (odds - 1) reaches sessMinPayout.
    ''' </summary>
    Public sessMinStake As Decimal
    Public sessMinPayout As Decimal
    Public sessMinSPLayStake As Decimal

    ''' <summary>
    ''' The largest liability a bet may take; 0 means no limit.
    ''' </summary>
    Public maximumLiability As Decimal

    ''' <summary>
    ''' Lay stakes are entered as stake (0), liability (1) or payout (2), see arbManager.
    ''' </summary>
    Public stakingMode As Integer
    Public layAt1000Stake As Decimal
    Public showSilksPref As Boolean
    ''' <summary>
    ''' Profit and loss shown net of commission.
    ''' </summary>
    Public nettProfitAndLoss As Boolean
    ''' <summary>
    ''' The runner order a new grid starts with, an index of its sort order list (0 to 9).
    ''' </summary>
    Public runnerOrder As Integer
    ''' <summary>
    ''' Refresh timers may run below 200 ms.
    ''' </summary>
    Public allowFastRefresh As Boolean
    Public enableGreyhoundInfo As Boolean
    ''' <summary>
    ''' The fastest refresh rate of the open markets in ms, kept by Main.getFastestRefreshRate; the
    ''' bets are polled at this rate, at least every 250 ms.
    ''' </summary>
    Public fastestRefreshRate As Integer

    ''' <summary>
    ''' Copies the preferences that the bet paths and the displays read into their globals; the
    ''' start runs it, and so does the Preferences' OK.
    ''' </summary>
    Public Sub applyPreferenceValues()
        maximumLiability = My.Settings.maxLiability
        layAt1000Stake = My.Settings.layAt1000Stake
        Module1.stakingMode = My.Settings.stakingMode
        nettProfitAndLoss = My.Settings.nettProfitAndLoss
        showSilksPref = My.Settings.showSilksOnLadder
        enableGreyhoundInfo = My.Settings.showGreyhoundInfo
    End Sub

    ''' <summary>
    ''' The exchange's limits in GBP: the minimum stake, the payout that lets a smaller stake
    ''' through, and the minimum liability of a lay at the starting price.
    ''' </summary>
    Private Const minStakeGBP As Decimal = 1D
    Private Const minPayoutGBP As Decimal = 10D
    Private Const minSPLayLiabilityGBP As Decimal = 10D

    ''' <summary>
    ''' Sets the account's currency and the session's limits in it, converted from GBP at the
    ''' exchange's rates (rates by currency code, as exchAPI.getCurrencyRates reads them); an
    ''' unknown currency or missing rates leave the GBP amounts.
    ''' </summary>
    Public Sub setSessionCurrency(ByVal currency As String, ByVal rates As Hashtable)
        sessionCurrency = If(currency, "")
        Dim rate As Decimal = 1D
        If Not IsNothing(rates) AndAlso sessionCurrency <> "" AndAlso rates.ContainsKey(sessionCurrency) Then rate = CDec(rates(sessionCurrency))
        sessMinStake = Math.Round(minStakeGBP * rate, 2)
        sessMinPayout = Math.Round(minPayoutGBP * rate, 2)
        sessMinSPLayStake = Math.Round(minSPLayLiabilityGBP * rate, 2)
    End Sub

    Public orderStreamConnected As Boolean
    Public pricesStreamConnected As Boolean

    ''' <summary>
    ''' Shared by the browser controls; Nothing gives them the default environment.
    ''' </summary>
    Public webView2Environment As CoreWebView2Environment

    ''' <summary>
    ''' Request throttles: reqCounter for requests sent, respCounter for responses received.
    ''' listSelecTradesReqCounter throttles the traded-volume requests on their own.
    ''' </summary>
    Public reqCounter As New RequestCounter
    Public respCounter As New RequestCounter
    Public listSelecTradesReqCounter As New RequestCounter
    Public transCounter As New TransactionCounter

    ''' <summary>
    ''' Serialises the calls into the spreadsheet.
    ''' </summary>
    Public excelCOMSync As New Object

#End Region

#Region "Diagnostic log"

    ''' <summary>
    ''' The folder of the program's logs: the settings folder.
    ''' </summary>
    Public ReadOnly Property logPath As String
        Get
            Return PortableSettingsProvider.settingsFolder
        End Get
    End Property

    Public verboseDiagnostic As Boolean
    Public logExcelDiagnosticData As Boolean

    ''' <summary>
    ''' Writes one line to the diagnostic log (the trace listener that Main puts in logPath): time,
    ''' the market of tb when tb is a tab page (callers also pass Nothing), and the text. A given obj is written out with its
    ''' public fields and properties. Errors are swallowed, so logging never throws into callers.
    ''' </summary>
    Public Sub logDiagnostic(ByVal tb As Object, ByVal msg As String, Optional ByVal obj As Object = Nothing)
        Try
            Dim market As String = ""
            Dim tabPage As betfairTabPage = TryCast(tb, betfairTabPage)
            If Not IsNothing(tabPage) Then market = "Market " & tabPage.currentMarketId & ": "
            If msg <> "" Then Trace.WriteLine(String.Format("{0:ddMMyyyy HH:mm:ss}:{0:fff}:{1}{2}", Now, market, msg))
            If Not IsNothing(obj) Then
                Dim line As New Text.StringBuilder("Object type:" & obj.GetType.Name & ",Members: ")
                For Each f As FieldInfo In obj.GetType.GetFields()
                    line.Append(f.Name).Append(":").Append(f.GetValue(obj)).Append(";")
                Next
                For Each p As PropertyInfo In obj.GetType.GetProperties()
                    If p.GetIndexParameters.Length = 0 Then line.Append(p.Name).Append(":").Append(p.GetValue(obj, Nothing)).Append(";")
                Next
                Trace.WriteLine(line.ToString)
            End If
        Catch ex As Exception
        End Try
    End Sub

#End Region

#Region "Numbers and text"

    ''' <summary>
    ''' The number in a text value; 0 for an empty or missing value. A comma counts as the decimal
    ''' point, so "2,5" and "2.5" both give 2.5 (callers strip thousand separators first). Reading
    ''' stops at the first character that is not part of a number, as Val does. Values that are
    ''' already numbers are returned as they are.
    ''' </summary>
    Public Function getVal(ByVal value As Object) As Decimal
        Try
            If IsNothing(value) OrElse IsDBNull(value) Then Return 0
            If TypeOf value Is String Then Return CDec(Val(Replace(CStr(value), ",", ".")))
            Return CDec(value)
        Catch ex As Exception
            Return 0
        End Try
    End Function

    ''' <summary>
    ''' Drops the thousand separators of an amount shown on the exchange's pages: "1,234.50" gives
    ''' "1234.50".
    ''' </summary>
    Public Function removeThousandSeparator(ByVal s As String) As String
        Return Replace(s, ",", "")
    End Function

    ''' <summary>
    ''' The value rounded up to the given number of decimals: RoundUp(1.231, 2) = 1.24.
    ''' </summary>
    Public Function RoundUp(ByVal value As Decimal, ByVal decimals As Integer) As Decimal
        Dim factor As Decimal = CDec(10 ^ decimals)
        Return Math.Ceiling(value * factor) / factor
    End Function

    ''' <summary>
    ''' The value rounded down to the given number of decimals: RoundDown(1.239, 2) = 1.23.
    ''' </summary>
    Public Function RoundDown(ByVal value As Decimal, ByVal decimals As Integer) As Decimal
        Dim factor As Decimal = CDec(10 ^ decimals)
        Return Math.Floor(value * factor) / factor
    End Function

    ''' <summary>
    ''' The object as one line of JSON, for the automation pipes.
    ''' </summary>
    Public Function objectToJson(ByVal obj As Object) As String
        Return JsonConvert.SerializeObject(obj)
    End Function

#End Region

#Region "Odds ladder"

    ''' <summary>
    ''' The exchange's price ladder: each band runs up to its top price in steps of its tick, from
    ''' 1.01 to 1000.
    ''' </summary>
    Private ReadOnly ladderBandTops() As Decimal = {2D, 3D, 4D, 6D, 10D, 20D, 30D, 50D, 100D, 1000D}
    Private ReadOnly ladderBandTicks() As Decimal = {0.01D, 0.02D, 0.05D, 0.1D, 0.2D, 0.5D, 1D, 2D, 5D, 10D}
    Private ReadOnly ladder() As Decimal = buildLadder()

    Private Const ladderMin As Decimal = 1.01D
    Private Const ladderMax As Decimal = 1000D
    ''' <summary>
    ''' Asian handicap markets have one tick of 0.01 over the whole range.
    ''' </summary>
    Private Const asianTick As Decimal = 0.01D
    ''' <summary>
    ''' Binary markets are priced from 0 to 100 in ticks of 0.1.
    ''' </summary>
    Private Const binaryTick As Decimal = 0.1D
    Private Const binaryMax As Decimal = 100D

    Private Function buildLadder() As Decimal()
        Dim prices As New List(Of Decimal)
        Dim price As Decimal = 1D
        For band As Integer = 0 To ladderBandTops.Length - 1
            Do While price < ladderBandTops(band)
                price += ladderBandTicks(band)
                prices.Add(price)
            Loop
        Next
        Return prices.ToArray
    End Function

    ''' <summary>
    ''' The ladder price for odds that may lie between two prices. direction 0 takes the nearer
    ''' price (the higher one at the midpoint), 1 the price at or below and 2 the price at or
    ''' above; roundNearest takes the nearer price whatever the direction. Odds below 1.01 give 0
    ''' when rounding down, stay as they are when rounding up (so that a check of the odds can
    ''' refuse them) and give 1.01 to the nearer price; odds above 1000 stay as they are when
    ''' rounding down or up (so that the same check refuses them) and give 1000 to the nearer
    ''' price. Asian markets use ticks of 0.01, line markets their own ticks of lineInterval from
    ''' lineMin to lineMax.
    ''' </summary>
    Public Function getNearestOdds(ByVal odds As Decimal, ByVal direction As Integer, ByVal asianMarket As Boolean,
                                   Optional ByVal roundNearest As Boolean = False, Optional ByVal lineMarket As Boolean = False,
                                   Optional ByVal lineMin As Decimal = 0, Optional ByVal lineMax As Decimal = 0, Optional ByVal lineInterval As Decimal = 0) As Decimal
        If roundNearest Then direction = 0
        If lineMarket Then
            Dim line As Decimal = roundToTick(odds, lineMin, lineInterval, direction)
            If line < lineMin Then Return lineMin
            If line > lineMax Then Return lineMax
            Return line
        End If
        If odds < ladderMin Then Return If(direction = 1, 0D, If(direction = 2, odds, ladderMin))
        If odds > ladderMax Then Return If(direction = 1 Or direction = 2, odds, ladderMax)
        If asianMarket Then Return roundToTick(odds, ladderMin, asianTick, direction)

        ' The last price at or below the odds, then the one after it.
        Dim idx As Integer = Array.BinarySearch(ladder, odds)
        If idx >= 0 Then Return ladder(idx)
        Dim upper As Decimal = ladder(Not idx)
        Dim lower As Decimal = ladder((Not idx) - 1)
        Select Case direction
            Case 1
                Return lower
            Case 2
                Return upper
            Case Else
                If odds - lower < upper - odds Then Return lower
                Return upper
        End Select
    End Function

    ''' <summary>
    ''' The next price above the odds on the market's ladder, at most the top of the ladder.
    ''' </summary>
    Public Function getNextOdds(ByVal odds As Decimal, ByVal binaryMarket As Boolean, ByVal asianMarket As Boolean) As Decimal
        If binaryMarket Then Return Math.Min(binaryMax, (Math.Floor(odds / binaryTick) + 1) * binaryTick)
        If odds < ladderMin Then Return ladderMin
        If odds >= ladderMax Then Return ladderMax
        If asianMarket Then Return ladderMin + (Math.Floor((odds - ladderMin) / asianTick) + 1) * asianTick
        Dim idx As Integer = Array.BinarySearch(ladder, odds)
        If idx >= 0 Then Return ladder(idx + 1)
        Return ladder(Not idx)
    End Function

    ''' <summary>
    ''' The next price below the odds on the market's ladder, at least the bottom of the ladder.
    ''' </summary>
    Public Function getPrevOdds(ByVal odds As Decimal, ByVal binaryMarket As Boolean, ByVal asianMarket As Boolean) As Decimal
        If binaryMarket Then Return Math.Max(0D, (Math.Ceiling(odds / binaryTick) - 1) * binaryTick)
        If odds <= ladderMin Then Return ladderMin
        If odds > ladderMax Then Return ladderMax
        If asianMarket Then Return ladderMin + (Math.Ceiling((odds - ladderMin) / asianTick) - 1) * asianTick
        Dim idx As Integer = Array.BinarySearch(ladder, odds)
        If idx >= 0 Then Return ladder(idx - 1)
        Return ladder((Not idx) - 1)
    End Function

    ''' <summary>
    ''' Rounds to the grid start + k * tick: 0 nearest (up at the midpoint), 1 down, 2 up.
    ''' </summary>
    Private Function roundToTick(ByVal value As Decimal, ByVal start As Decimal, ByVal tick As Decimal, ByVal direction As Integer) As Decimal
        Dim steps As Decimal = (value - start) / tick
        Select Case direction
            Case 1
                steps = Math.Floor(steps)
            Case 2
                steps = Math.Ceiling(steps)
            Case Else
                steps = Math.Round(steps, MidpointRounding.AwayFromZero)
        End Select
        Return start + steps * tick
    End Function

    ''' <summary>
    ''' The lowest lay odds at which a bet of this stake reaches the minimum payout, so that it is
    ''' accepted below the minimum stake: stake * (odds - 1) &gt;= sessMinPayout, rounded up to the
    ''' ladder, and at most its top.
    ''' </summary>
    Public Function calcMinStakeLayOdds(ByVal stake As Decimal, ByVal asianMarket As Boolean) As Decimal
        Return Math.Min(getNearestOdds(sessMinPayout / stake + 1, 2, asianMarket), ladderMax)
    End Function

#End Region

#Region "Windows"

    Private Declare Function DwmSetWindowAttribute Lib "dwmapi.dll" (ByVal hwnd As IntPtr, ByVal attribute As Integer, ByRef pvAttribute As Integer, ByVal cbAttribute As Integer) As Integer
    Private Const DWMWA_USE_IMMERSIVE_DARK_MODE As Integer = 20

    ''' <summary>
    ''' Gives the window a dark title bar. Where the desktop has no such setting the call fails and
    ''' the title bar stays as it is.
    ''' </summary>
    Public Sub setWindowTitleDarkMode(ByVal hWnd As IntPtr)
        Try
            Dim useDarkMode As Integer = 1
            DwmSetWindowAttribute(hWnd, DWMWA_USE_IMMERSIVE_DARK_MODE, useDarkMode, 4)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' True while some part of the form lies on one of the screens.
    ''' </summary>
    Public Function checkFormIsOnScreen(ByVal frm As Form) As Boolean
        For Each scr As Screen In Screen.AllScreens
            If scr.WorkingArea.IntersectsWith(frm.Bounds) Then Return True
        Next
        Return False
    End Function

    ''' <summary>
    ''' The primary screen's size over 1920 x 1080, for sizes laid out on a 1080p screen.
    ''' </summary>
    Public Function GetScaleFactorFor1080p() As SizeF
        Dim bounds As Rectangle = Screen.PrimaryScreen.Bounds
        Return New SizeF(bounds.Width / 1920.0F, bounds.Height / 1080.0F)
    End Function

    ''' <summary>
    ''' Asks for one line of text and returns it; "" when the user cancels. xPos and yPos of -1
    ''' centre the box on the screen.
    ''' </summary>
    Public Function displayMyInputBox(ByVal prompt As String, ByVal title As String, ByVal defaultResponse As String, ByVal xPos As Integer, ByVal yPos As Integer) As String
        Using box As New MyInputBox
            box.Text = title
            box.Prompt.Text = prompt
            box.ValueTB.Text = defaultResponse
            If xPos = -1 Or yPos = -1 Then
                box.StartPosition = FormStartPosition.CenterScreen
            Else
                box.StartPosition = FormStartPosition.Manual
                box.Location = New Point(xPos, yPos)
            End If
            If box.ShowDialog() = DialogResult.OK Then Return box.ValueTB.Text
            Return ""
        End Using
    End Function

    ''' <summary>
    ''' Plays a .wav file without waiting for it to end, and writes to the diagnostic log (for the
    ''' market of tb, as what) that it played or why not. The file is loaded before it plays, as
    ''' under Mono an error of the load that Play starts ends the program.
    ''' </summary>
    Public Sub PlayWav(ByVal fileName As String, Optional ByVal tb As Object = Nothing, Optional ByVal what As String = "Sound")
        Dim reason As String = ""
        Try
            Dim player As New Media.SoundPlayer(fileName)
            player.Load()
            player.Play()
        Catch ex As Exception
            reason = ex.Message
        End Try
        logDiagnostic(tb, what & If(reason = "", " played: ", " not played (" & reason & "): ") & fileName)
    End Sub

#End Region

#Region "Saved user name"

    ''' <summary>
    ''' Reads a user name saved in the form used before AES: each character combined by Xor with
    ''' the next character of the key, the key repeating. The same call also writes that form.
    ''' </summary>
    Public Function DecryptStr(ByVal text As String, ByVal key As String) As String
        If String.IsNullOrEmpty(text) Or String.IsNullOrEmpty(key) Then Return ""
        Dim result As New Text.StringBuilder(text.Length)
        For i As Integer = 0 To text.Length - 1
            result.Append(ChrW(AscW(text(i)) Xor AscW(key(i Mod key.Length))))
        Next
        Return result.ToString
    End Function

#End Region

End Module
