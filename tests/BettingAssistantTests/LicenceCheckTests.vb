Imports System.Configuration
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Reflection
Imports System.Threading
Imports Betting_Assistant
Imports Xunit

''' <summary>
''' The program's licence handling as its start runs it: Main_Load signs in on the exchange
''' stand-in through the sign-in window's Direct Login tab, and checkRegistration asks the licence
''' stand-in, which refuses, through part 001's Service1. The settings point the program at both.
''' The window closes when the subscription is not in force, and when the start fails before the
''' check.
''' </summary>
Public Class LicenceCheckTests
    Implements IDisposable

    Private Shared ReadOnly mainFormField As FieldInfo = GetType(Module1).GetField("mainFormInstance", BindingFlags.Static Or BindingFlags.NonPublic)
    Private ReadOnly previousMainForm As Object = mainFormField.GetValue(Nothing)
    Private ReadOnly exchange As New ExchangeFixture
    Private ReadOnly licence As New LicenceStandIn.LicenceService(freePort())
    Private ReadOnly settings As Betting_Assistant.My.MySettings = Betting_Assistant.My.MySettings.Default
    Private ReadOnly serviceSettings As ApplicationSettingsBase = CType(GetType(BA_Launcher.raldador.Service1).Assembly.GetType("BA_Launcher.raldador.My.MySettings").GetProperty("Default").GetValue(Nothing), ApplicationSettingsBase)
    Private ReadOnly oldServiceURL As String = CStr(serviceSettings("BA_Launcher_raldador_Service1"))
    Private ReadOnly oldLoginURL As String = exchAPI.loginURL
    Private ReadOnly oldRPCURL As String = exchAPI.apiRPCURL
    Private ReadOnly folder As String = Path.Combine(Path.GetTempPath(), "settings-" & Guid.NewGuid().ToString("N"))
    Private ReadOnly savedFolder As String = PortableSettingsProvider.settingsFolder
    Private ReadOnly savedProfile As String = currentProfile
    Private main As Main

    Public Sub New()
        PortableSettingsProvider.settingsFolder = folder
        settings.Reload()
        settings("loginURLInternational") = exchange.baseAddress & "api/login"
        settings("apiURLInternational") = exchange.baseAddress & "exchange/betting/rest/v1.0/"
        settings("accountURLInternational") = exchange.baseAddress & "exchange/account/rest/v1.0/"
        settings("streamServiceAddress") = exchange.streamAddress
        serviceSettings("BA_Launcher_raldador_Service1") = licence.Url
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        If Not IsNothing(main) AndAlso Not main.IsDisposed Then
            GetType(Main).GetField("closeSilently", BindingFlags.Instance Or BindingFlags.NonPublic).SetValue(main, True)
            main.Invoke(Sub() main.Close())
        End If
        mainFormField.SetValue(Nothing, previousMainForm)
        serviceSettings("BA_Launcher_raldador_Service1") = oldServiceURL
        currentProfile = savedProfile
        PortableSettingsProvider.settingsFolder = savedFolder
        settings.Reload()
        If Directory.Exists(folder) Then Directory.Delete(folder, True)
        exchAPI.loginURL = oldLoginURL
        exchAPI.apiRPCURL = oldRPCURL
        licence.Dispose()
        exchange.Dispose()
    End Sub

    Private Shared Function freePort() As Integer
        Dim probe As New TcpListener(IPAddress.Loopback, 0)
        probe.Start()
        Dim port As Integer = CType(probe.LocalEndpoint, IPEndPoint).Port
        probe.Stop()
        Return port
    End Function

    ''' <summary>
    ''' Runs the program's Main window on a UI thread of its own, as the program's MainForm, signs
    ''' in on the Direct Login tab with the given settings profile chosen, and answers the
    ''' subscription form with its OK button. The sign-in window lists the profiles once its
    ''' browser core has started, which these machines lack, so the profile is added to its list. True when the window closed within 30 seconds; subscriptionShown tells whether the
    ''' subscription form came up.
    ''' </summary>
    Private Function startProgram(ByVal profile As String, ByRef subscriptionShown As Boolean) As Boolean
        Dim shown As Boolean = False
        Dim closed As New ManualResetEvent(False)
        Dim ui As New Thread(Sub()
                                 main = New Main
                                 mainFormField.SetValue(Nothing, main)
                                 Dim user As New System.Windows.Forms.Timer With {.Interval = 200}
                                 AddHandler user.Tick, Sub()
                                                           For Each f As Form In Application.OpenForms.Cast(Of Form).ToArray
                                                               If Not f.Visible Then Continue For
                                                               If TypeOf f Is BetfairLoginForm Then
                                                                   Dim login As BetfairLoginForm = CType(f, BetfairLoginForm)
                                                                   login.TabControl1.SelectedIndex = 1
                                                                   login.UserIdTB.Text = "tester"
                                                                   login.PasswordTB.Text = "secret"
                                                                   If Not login.ProfileCombo.Items.Contains(profile) Then login.ProfileCombo.Items.Add(profile)
                                                                   login.ProfileCombo.SelectedItem = profile
                                                                   login.LoginButton.PerformClick()
                                                               ElseIf TypeOf f Is Subscription Then
                                                                   shown = True
                                                                   CType(f, Subscription).Button1.PerformClick()
                                                               End If
                                                           Next
                                                       End Sub
                                 user.Start()
                                 Application.Run(main)
                                 user.Dispose()
                                 closed.Set()
                             End Sub) With {.IsBackground = True}
        ui.SetApartmentState(ApartmentState.STA)
        ui.Start()
        Dim closedInTime As Boolean = closed.WaitOne(30000)
        subscriptionShown = shown
        Return closedInTime
    End Function

    ' The licence service knows no one: the user is not registered and has no subscription, the
    ' subscription form comes up, and the program closes.
    <Fact>
    Public Sub an_unregistered_user_sees_the_subscription_form_and_the_program_closes()
        Dim subscriptionShown As Boolean

        Assert.True(startProgram(savedProfile, subscriptionShown), "the program went on without a subscription")

        Assert.True(subscriptionShown)
        Assert.False(registered)
        Assert.True(subexpired)
    End Sub

    ' The profile chosen at sign-in has a settings file that cannot be read: the start fails
    ' before the subscription check, and the program closes without going on.
    <Fact>
    Public Sub a_start_that_fails_before_the_check_closes_the_program()
        Directory.CreateDirectory(folder)
        File.WriteAllText(PortableSettingsProvider.settingsFile("Unreadable"), "not settings")
        Dim subscriptionShown As Boolean

        Assert.True(startProgram("Unreadable", subscriptionShown), "the program went on after its start failed")

        Assert.False(subscriptionShown)
    End Sub

End Class
