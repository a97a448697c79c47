Imports System.IO
Imports System.Reflection
Imports Betting_Assistant
Imports Xunit

''' <summary>
''' Screen recording as a user starts it: with "R Starts/Stops Screen Recording" on and a market
''' opened from the market tree, R (its key message, as the window's message loop hands it to the
''' key filter) has the screen recorder (the stand-in recorder of stubs/, run as a program of its
''' own) record the main window into a file named after the market, and R again stops it. The
''' message boxes that the key shows are answered with their OK button.
''' </summary>
Public Class ScreenRecordingTests
    Implements IClassFixture(Of ProgramBehindTheCheck)
    Implements IDisposable

    Private ReadOnly main As Main
    Private ReadOnly settings As Betting_Assistant.My.MySettings = Betting_Assistant.My.MySettings.Default
    Private ReadOnly saved As Boolean = settings.recordHotKeyEnabled
    Private recorder As Process

    Public Sub New(ByVal program As ProgramBehindTheCheck)
        main = program.main
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        settings.recordHotKeyEnabled = saved
        If Not IsNothing(recorder) AndAlso Not recorder.HasExited Then recorder.Kill()
    End Sub

    Private Sub pressR()
        main.Invoke(Sub()
                        Dim ok As New Timer With {.Interval = 200}
                        AddHandler ok.Tick, Sub()
                                                For Each f As Form In Application.OpenForms.Cast(Of Form).Where(Function(o) o.Modal).ToArray
                                                    f.Controls.OfType(Of Button).Single(Function(b) b.Text = "OK").PerformClick()
                                                Next
                                            End Sub
                        ok.Start()
                        Dim keys As IMessageFilter = CType(GetType(Main).GetField("_globalKeyEvents", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(main), IMessageFilter)
                        keys.PreFilterMessage(Message.Create(main.Handle, &H100, New IntPtr(Windows.Forms.Keys.R), IntPtr.Zero))
                        ok.Dispose()
                    End Sub)
    End Sub

    ''' <summary>The recorder's next line on its terminal, waited for 30 s at most.</summary>
    Private Function recorderSays() As String
        Dim line As Threading.Tasks.Task(Of String) = recorder.StandardOutput.ReadLineAsync
        Assert.True(line.Wait(30000), "the recorder said nothing")
        Return line.Result
    End Function

    ' The file is named after the market as the tree shows it, its start time first: "14:30 2m Hcap
    ' Chase" gives "1430_2m_Hcap_Chase.mp4" in the Videos folder.
    <Fact>
    Public Sub r_records_the_main_window_into_a_file_named_after_the_market_and_r_again_stops_it()
        settings.recordHotKeyEnabled = True
        Dim node As eventTreeNode = main.selectMarketTreeFrm.selectMarketTree.getNodeByMarketId(ProgramBehindTheCheck.marketId, True)
        main.Invoke(Sub() CType(main.TabControl1.SelectedTab, betfairTabPage).goMarket(node, True, False, False, node.marketResp))
        Dim file As String = Environment.GetFolderPath(Environment.SpecialFolder.MyVideos) & "\" & node.bfEvent.startTime.Value.ToString("HHmm") & "_2m_Hcap_Chase.mp4"
        recorder = Process.Start(New ProcessStartInfo("mono", """" & GetType(RaldadorRecordIRemote.IRaldadorRecord).Assembly.Location & """") With {.UseShellExecute = False, .RedirectStandardOutput = True})
        Try
            recorderSays() ' it serves once it has said so
            pressR()
            Dim place As String = CStr(main.Invoke(Function()
                                                       Dim screen As Screen = Screen.FromControl(main)
                                                       Return String.Format("screen {0} at {1},{2} size {3}x{4}", screen.DeviceName, main.Left - screen.Bounds.X, main.Top - screen.Bounds.Y, main.Width, main.Height)
                                                   End Function))
            Assert.EndsWith("record " & file & " " & place, recorderSays)
            recorderSays() ' the recording's limit
            pressR()
            Assert.EndsWith("stopped " & file.Replace("\"c, Path.DirectorySeparatorChar), recorderSays)
        Finally
            IO.File.Delete(file.Replace("\"c, Path.DirectorySeparatorChar))
        End Try
    End Sub

End Class
