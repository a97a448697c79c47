' Shows a Betfair login window with two routes: an embedded single sign-on page on tab 0, or typed
' username and password on tab 1. Load lays out the page and status WebView2 panes and restores
' saved settings, then selects the exchange, whose change handler runs loadUrl to open the sign-on
' page. Each finished navigation reads the page cookies; loggedIn=true and ssoid set loginSuccess
' and productToken and close the form. Otherwise a page script posts the typed username back to
' the host. A profile combo offers only profiles whose named mutex no other running instance
' holds, and callers read the public fields once the form closes.
Imports Microsoft.Web.WebView2.Core
Imports Microsoft.Web.WebView2.WinForms
Imports System.ComponentModel
Imports System.Web

Public Class BetfairLoginForm
    ''' <summary>
    ''' Holds the ssoid cookie value taken in WebView2_NavigationCompleted.
    ''' </summary>
    Public productToken As String
    ''' <summary>
    ''' Set True either by a loggedIn=true cookie or by the direct Login button.
    ''' </summary>
    Public loginSuccess As Boolean
    ''' <summary>
    ''' True only when the form was closed through the direct-login tab.
    ''' </summary>
    Public directLogin As Boolean
    Public username As String
    Public password As String
    Public Shared loginResponseText As String
    ''' <summary>
    ''' Profile name to preselect in ProfileCombo; empty selects the first listed profile.
    ''' </summary>
    Public autoProfile As String
    ''' <summary>
    ''' Set around programmatic changes to RememberUsernameCB so its handler skips the confirmation
    ''' prompt.
    ''' </summary>
    Private ignoreCheckBoxChange As Boolean
    ''' <summary>
    ''' Started in loadUrl and stopped in focusLogin, timing the page load up to focusing.
    ''' </summary>
    Dim sw As New Stopwatch
    Dim bfExch As New exchAPI
    ''' <summary>
    ''' Created in Form1_Load and fired once, 200 ms later.
    ''' </summary>
    Private WithEvents focusTimer As System.Windows.Forms.Timer
    Private loadingLabel As New Label
    Dim WithEvents WebView2 As New WebView2
    Dim statusWebView As New WebView2
    Dim webViewLeftPanel As New Panel
    Dim webViewRightPanel As New Panel

    Private Sub ExchangeCombo_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ExchangeCombo.SelectedIndexChanged
        Try
            loadUrl()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Lists Default and every saved profile whose per-profile mutex, named "Local\" &amp;
    ''' mutexName &amp; "_" &amp; name, is not held elsewhere; if none is free, asks for a new
    ''' profile name.
    ''' </summary>
    Private Sub populateProfiles()
        Try
            Dim profiles() As String = PortableSettingsProvider.getProfileNames()
            Dim i As Integer
            ProfileCombo.Items.Clear()

            If Not isInstanceRunning("Local\" & mutexName & "_Default") Then
                ProfileCombo.Items.Add("Default")
            End If
            If Not IsNothing(profiles) Then
                For i = 0 To profiles.Length - 1
                    If Not isInstanceRunning("Local\" & mutexName & "_" & profiles(i)) Then ProfileCombo.Items.Add(profiles(i))
                Next
            End If

            If ProfileCombo.Items.Count = 0 Then
                'There are no free profiles so create a new one
                Dim profileName As String = displayMyInputBox("There are other instance(s) of this application already running and there are no spare profiles." &
                      vbLf & "Please enter new profile name", "New profile required", "", -1, -1)
                ' A blank name cancels the whole dialog, so the caller sees DialogResult.Cancel.
                If Trim(profileName) = "" Then  'presumably they hit cancel button
                    DialogResult = DialogResult.Cancel
                    Close()
                    Exit Sub
                End If
                Dim changedIt As Boolean
                ' Compares without case and appends "_2" until unique, rescanning each time: with
                ' "Work" and "WORK_2" saved, entering "Work" gives "Work_2" and then "Work_2_2".
                Do
                    changedIt = False
                    If Not IsNothing(profiles) Then
                        For i = 0 To profiles.Length - 1
                            If UCase(profiles(i)) = UCase(profileName) Then
                                profileName &= "_2"
                                changedIt = True
                                Exit For
                            End If
                        Next
                    End If
                Loop Until changedIt = False
                ProfileCombo.Items.Add(profileName)
                PortableSettingsProvider.createProfile(profileName)  'save it in settings file
            End If

            If autoProfile = "" Then
                ProfileCombo.SelectedIndex = 0
            Else
                ' If autoProfile matches no listed item, the selection is left unchanged.
                For i = 0 To ProfileCombo.Items.Count - 1
                    If ProfileCombo.Items(i) = autoProfile Then
                        ProfileCombo.SelectedIndex = i
                        Exit For
                    End If
                Next
            End If
        Catch

        End Try
    End Sub

    Private Function isInstanceRunning(ByVal instName As String) As Boolean
        Try
            Dim mutex As Threading.Mutex
            Dim result As Boolean
            Dim mutexResult As Boolean

            ' mutexResult is True only when this call created the mutex, meaning no other instance
            ' owns that name; the handle is closed at once so it is not kept.
            mutex = New Threading.Mutex(False, instName, mutexResult)

            If mutexResult = True Then
                result = False
            Else
                result = True
            End If

            mutex.Close()

            Return result
        Catch ex As Exception
            ' Any exception counts as not running, so that profile remains selectable.
            Return False
        End Try

    End Function

    Private Sub RememberUsernameCB_CheckedChanged(sender As Object, e As EventArgs) Handles RememberUsernameCB.CheckedChanged
        If Not ignoreCheckBoxChange Then
            ' Answering No unchecks the box, which raises this handler again through the unchecked
            ' branch, turning autoLogon off and clearing the stored name.
            If RememberUsernameCB.Checked Then
                If MsgBox("Storing the user name on your computer may pose a security risk, are you sure you want it remembered?", MsgBoxStyle.YesNo Or MsgBoxStyle.SystemModal) = MsgBoxResult.Yes Then
                    My.MySettings.Default.autoLogon = True
                Else
                    RememberUsernameCB.Checked = False
                    My.MySettings.Default.autoUserNameStr = ""
                End If
            Else
                My.MySettings.Default.autoLogon = False
                My.MySettings.Default.autoUserNameStr = ""
            End If

        Else
            ' The flag is consumed by a single event, so later user clicks prompt as usual.
            ignoreCheckBoxChange = False
        End If
        ' Settings are saved on every path, including the suppressed one.
        My.MySettings.Default.Save()
    End Sub

    Private Sub LoginButton_Click(sender As Object, e As EventArgs) Handles LoginButton.Click
        Try
            ' Only the direct-login tab acts; on the sign-on tab login completes through the page
            ' cookies instead.
            If TabControl1.SelectedIndex = 1 Then
                username = UserIdTB.Text
                password = PasswordTB.Text
                If My.MySettings.Default.autoLogon Then
                    ' The name is stored only AES-encrypted and only while remembering is enabled;
                    ' the password is passed to the caller but never saved.
                    My.MySettings.Default.autoUserNameStr = StringEncryption.AES_Encrypt(username)
                End If
                loginSuccess = True
                directLogin = True
                Me.Close()
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub TabControl1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles TabControl1.SelectedIndexChanged
        Select Case TabControl1.SelectedIndex
            Case 0	'Login screen
                ' The flag is updated before loadUrl, which navigates only when direct login is
                ' off.
                My.MySettings.Default.betfairDirectLogin = False
                loadUrl()
            Case 1	'direct login
                My.MySettings.Default.betfairDirectLogin = True
                If My.MySettings.Default.autoLogon Then
                    ' A name saved in the older DecryptStr format is read once, then rewritten
                    ' with AES and flagged, so later reads take the AES branch.
                    If My.MySettings.Default.userNameAESEncrypted Then
                        UserIdTB.Text = StringEncryption.AES_Decrypt(My.MySettings.Default.autoUserNameStr)
                    Else
                        UserIdTB.Text = DecryptStr(My.MySettings.Default.autoUserNameStr, "magic")
                        My.MySettings.Default.autoUserNameStr = StringEncryption.AES_Encrypt(UserIdTB.Text)
                        My.MySettings.Default.userNameAESEncrypted = True
                    End If
                End If
                ' Focuses the password box once a remembered name fills the user field.
                If UserIdTB.Text = "" Then
                    UserIdTB.Select()
                Else
                    PasswordTB.Select()
                End If
        End Select
    End Sub

    Private Sub focusTimer_Tick(sender As Object, e As EventArgs) Handles focusTimer.Tick
        Try
            ' Stops and disposes itself on the first tick, so the form is activated once after
            ' load.
            focusTimer.Stop()
            focusTimer.Dispose()
            Me.Activate()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub BetfairLoginForm_Closing(sender As Object, e As CancelEventArgs) Handles Me.Closing
        Try
            Me.WebView2.Visible = False
            Me.statusWebView.Visible = False
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' The page script posts the username field's value, and WebMessageAsJson wraps it in quotes:
    ''' "\"bob\"" (length 5) gives Mid(..., 2, 3) = bob; escapes inside stay JSON-encoded.
    ''' </summary>
    Private Sub WebView2_WebMessageReceived(sender As Object, e As CoreWebView2WebMessageReceivedEventArgs) Handles WebView2.WebMessageReceived
        Try
            username = Mid(e.WebMessageAsJson, 2, e.WebMessageAsJson.Length - 2)
            ' The sign-on page submits the password itself, so none is kept here.
            password = ""
        Catch ex As Exception

        End Try
    End Sub

    Private Sub EnableHttp2CB_CheckedChanged(sender As Object, e As EventArgs) Handles EnableHttp2CB.CheckedChanged
        Try
            My.MySettings.Default.http2Enabled = EnableHttp2CB.Checked
            My.MySettings.Default.Save()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Focuses the password field when a remembered name was prefilled, otherwise the username
    ''' field.
    ''' </summary>
    Private Async Sub focusLogin(ByVal waitTime As Integer)
        Try
            Me.Activate()
            Me.WebView2.Focus()
            sw.Stop()
            If My.MySettings.Default.autoLogon Then
                Await WebView2.ExecuteScriptAsync("document.getElementById('password').focus();")
            Else
                Await WebView2.ExecuteScriptAsync("document.getElementById('username').focus();")
            End If

        Catch
        End Try
    End Sub

    Private Async Sub WebView2_NavigationCompleted(ByVal sender As Object, ByVal e As CoreWebView2NavigationCompletedEventArgs) Handles WebView2.NavigationCompleted
        Try
            Dim result As String = Await WebView2.ExecuteScriptAsync("document.cookie")
            ' ExecuteScriptAsync returns a JSON string, so the outer quotes are trimmed before
            ' splitting: "loggedIn=true; ssoid=abc" gives the names loggedIn and ssoid.
            Dim flds() As String = Split(result.Trim(""""c), ";")
            Dim s As String
            Dim pos As Integer
            Dim n As String
            Dim v As String
            For Each s In flds
                pos = InStr(s, "=")
                If pos <> 0 Then
                    n = Trim(Mid(s, 1, pos - 1))
                    ' The value keeps everything after the first "=", so a token containing "="
                    ' stays whole.
                    v = Mid(s, pos + 1)
                    Select Case n
                        Case "loggedIn"
                            If v = "true" Then
                                loginSuccess = True
                            End If
                        Case "ssoid"
                            productToken = v
                    End Select
                End If
            Next
            ' Closing here also skips the page scripting below, and the remembered name is the one
            ' reported by WebView2_WebMessageReceived.
            If loginSuccess Then
                If My.MySettings.Default.autoLogon Then
                    My.MySettings.Default.autoUserNameStr = StringEncryption.AES_Encrypt(username)
                End If
                Me.Close()
                Return
            End If
            Dim r As String = Me.WebView2.Source.OriginalString
            ' Only the login pages opened by loadUrl carry "product=" in their URL, so only they
            ' get the scripts.
            If InStr(r, "product=") <> 0 Or IsNothing(r) Then
                ' Each keystroke in the password field posts the username to the host, feeding
                ' WebView2_WebMessageReceived.
                Await WebView2.ExecuteScriptAsync("document.getElementById('password').addEventListener('input',function() {chrome.webview.postMessage(document.getElementById('username').value)});")
                Await WebView2.ExecuteScriptAsync("document.getElementById('password').addEventListener('input',function() {chrome.webview.postMessage(document.getElementById('username').value)});")
                If My.MySettings.Default.autoLogon Then
                    If My.MySettings.Default.userNameAESEncrypted Then
                        ' JavaScriptStringEncode escapes quotes and backslashes so the name cannot
                        ' end the single-quoted script literal.
                        Await WebView2.ExecuteScriptAsync("document.getElementById('username').value='" & HttpUtility.JavaScriptStringEncode(StringEncryption.AES_Decrypt(My.MySettings.Default.autoUserNameStr)) & "';")
                    Else
                        Await WebView2.ExecuteScriptAsync("document.getElementById('username').value='" & HttpUtility.JavaScriptStringEncode(DecryptStr(My.MySettings.Default.autoUserNameStr, "magic")) & "';")
                        With My.MySettings.Default
                            ' Same one-time migration from the DecryptStr format to AES as on the
                            ' direct-login tab.
                            .autoUserNameStr = StringEncryption.AES_Encrypt(DecryptStr(.autoUserNameStr, "magic"))
                        End With
                        My.MySettings.Default.userNameAESEncrypted = True
                    End If
                End If
            End If

            ' Runs after every navigation that did not end in a login.
            focusLogin(500)

        Catch
        End Try
    End Sub

    Private Async Sub Form1_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            Me.Text = "Betfair Login (Version: " & programVersionBetfair & ")"
            webViewLeftPanel.Dock = DockStyle.Left
            ' The sign-on page gets a fixed 844-pixel left pane; the status page fills the rest of
            ' the first tab.
            webViewLeftPanel.Width = 844
            webViewRightPanel.Dock = DockStyle.Fill
            WebView2.Dock = DockStyle.Fill
            webViewLeftPanel.Controls.Add(WebView2)
            statusWebView.Dock = DockStyle.Fill
            webViewRightPanel.Controls.Add(statusWebView)
            Me.TabControl1.TabPages(0).Controls.Add(webViewRightPanel)
            Me.TabControl1.TabPages(0).Controls.Add(webViewLeftPanel)
            If My.MySettings.Default.autoLogon Then
                ' Suppresses the warning prompt while restoring the saved checkbox state.
                ignoreCheckBoxChange = True
                RememberUsernameCB.Checked = True
                ignoreCheckBoxChange = False
            End If
            EnableHttp2CB.Checked = My.MySettings.Default.http2Enabled
            If My.MySettings.Default.betfairDirectLogin Then
                ' Switching tabs raises TabControl1_SelectedIndexChanged, which fills the
                ' remembered username.
                Me.TabControl1.SelectedIndex = 1
            End If
            ' The status view is initialised before its Source is set.
            Await statusWebView.EnsureCoreWebView2Async(webView2Environment)
            ' Changing the combo index raises ExchangeCombo_SelectedIndexChanged and so loadUrl; a
            ' saved value outside the three names sets no index and no status page.
            Select Case My.MySettings.Default.loginExchange
                Case "International"
                    ExchangeCombo.SelectedIndex = 0
                    statusWebView.Source = New Uri("https://status.developer.betfair.com/")
                Case "Romanian"
                    ExchangeCombo.SelectedIndex = 1
                    statusWebView.Source = New Uri("https://status.developer.betfair.com/")
                Case "New Zealand"
                    ExchangeCombo.SelectedIndex = 2
                    statusWebView.Source = New Uri("https://status.developer.betfair.com.au/")
            End Select

            ' This can close the form if no profile is free and the new-profile prompt is
            ' cancelled.
            populateProfiles()
            focusTimer = New System.Windows.Forms.Timer
            focusTimer.Interval = 200
            focusTimer.Start()

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Navigates the sign-on view to the chosen exchange's login page and persists the exchange so
    ''' Form1_Load restores it next time.
    ''' </summary>
    Private Async Sub loadUrl()
        Try
            sw.Reset()
            sw.Start()
            loadingLabel.Text = "Loading ..."
            loadingLabel.Font = New Font("Arial", 20)
            loadingLabel.BackColor = Color.Black
            loadingLabel.ForeColor = Color.White
            loadingLabel.Dock = DockStyle.Fill
            loadingLabel.TextAlign = ContentAlignment.MiddleCenter
            Await WebView2.EnsureCoreWebView2Async(webView2Environment)
            ' Cleared first so only the New Zealand choice leaves it True before
            ' exchAPI.enableNewZealandAPI runs.
            My.MySettings.Default.NZCustomer = False
            Select Case ExchangeCombo.SelectedIndex
                Case 0	'international
                    My.MySettings.Default.loginExchange = "International"
                    ' In direct-login mode the exchange is recorded but no page is loaded.
                    If Not My.MySettings.Default.betfairDirectLogin Then
                        WebView2.Source = New Uri("https://identitysso.betfair.com/view/login?product=YOUR_PRODUCT_ID&url=https://www.betfair.com")
                    End If
                Case 1	'Romanian
                    My.MySettings.Default.loginExchange = "Romanian"
                    If Not My.MySettings.Default.betfairDirectLogin Then
                        WebView2.Source = New Uri("https://identitysso.betfair.ro/view/login?product=YOUR_PRODUCT_ID&url=https://www.betfair.com")
                    End If
                Case 2	'New Zealand
                    My.MySettings.Default.loginExchange = "New Zealand"
                    If Not My.MySettings.Default.betfairDirectLogin Then
                        WebView2.Source = New Uri("https://identitysso.betfair.com.au/view/login?product=YOUR_PRODUCT_ID&url=https://www.betfair.com.au")
                    End If
                    My.MySettings.Default.NZCustomer = True
            End Select
            exchAPI.enableNewZealandAPI()
        Catch ex As Exception
            ' Unlike the other handlers, failures here are logged rather than silently ignored.
            logDiagnostic(vbNullString, ex.ToString, Nothing)
        End Try
    End Sub

End Class
