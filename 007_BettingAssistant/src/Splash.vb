Imports System.Threading

Public NotInheritable Class Splash
    Private Sub Splash_Load(ByVal sender As System.Object, _
                            ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            Select Case 1
                Case 1
                    Me.Copyright.Text = "Copyright 2011, " + My.Application.Info.CompanyName
                Case 2, 3
                    Me.Invoke(New deferredResultWrapper( _
                          AddressOf Me.loadLogo))
            End Select
            ' This value is in milliseconds, so the splash stays up for at least ten seconds.
            My.Application.MinimumSplashScreenDisplayTime = 10000

            ' The "Global\" prefix makes the semaphore name visible to every session on the
            ' machine. Each instance opens the same 100-slot semaphore, so all of them share one
            ' count.
            Select Case 1
                Case 1
                    'Betfair instance semaphore...
                    Module1.instanceCountSemaphore = New System.Threading.Semaphore(100, 100, "Global\BettingAssistantBetfairSemaphore")
                Case 2
                    'Betdaq instance semaphore...
                    Module1.instanceCountSemaphore = New System.Threading.Semaphore(100, 100, "Global\BettingAssistantBetdaqSemaphore")
                Case 3
                    'Matchbook instance semaphore...
                    Module1.instanceCountSemaphore = New System.Threading.Semaphore(100, 100, "Global\BettingAssistantMatchbetSemaphore")
            End Select

            ' Taking and then releasing a slot reads the count, because Release returns the free
            ' count from before the release. For example, with two other instances running,
            ' WaitOne leaves 97 free, Release returns 97, and 100 - 97 gives 3, counting this
            ' instance.
            Module1.instanceCountSemaphore.WaitOne()
            Module1.appInstanceCount = 100 - Module1.instanceCountSemaphore.Release()
            ' This slot stays held while the application runs, so later instances count this one.
            Module1.instanceCountSemaphore.WaitOne()
            'Restrict the application to single instance...
            If Module1.appInstanceCount > 1 And My.Settings.singleInstanceApplication Then
                ' The slot is given back before exiting, so the count stays correct for the other
                ' instances.
                Module1.instanceCountSemaphore.Release()
                Environment.Exit(0)
            End If
        Catch ex As Exception
            ' Any failure here is only logged, and the splash carries on.
            Module1.logDiagnostic(Nothing, ex.ToString, Nothing)
        End Try
    End Sub
    Private Sub loadLogo()
        Try
            Dim theStream As System.IO.Stream

            'Let's not assume the bitmap will use the 32 bit Red-Green-Blue-Alpha encoding...
            Dim curApplication As System.Reflection.Assembly = System.Reflection.Assembly.LoadFrom(Application.ExecutablePath)
            Dim namespaceString As String = MyClass.GetType().Namespace
            ' The resource name is the form's namespace followed by the bitmap's name. Any failure
            ' leaves the default background.
            theStream = curApplication.GetManifestResourceStream(namespaceString + ".Betting_Assistant_Betdaq_Logo.bmp")
            Me.BackgroundImage = Image.FromStream(theStream)

        Catch ex As Exception

        End Try
    End Sub
End Class
