Imports System.IO
Imports System.Reflection
Imports Betting_Assistant
Imports Xunit

''' <summary>
''' Screen recording: the record key's code finds the screen recorder (the stand-in recorder of
''' stubs/, run as a program of its own) and hands it the record and stop commands.
''' </summary>
Public Class ScreenRecordingTests
    Implements IClassFixture(Of ProgramBehindTheCheck)

    Private ReadOnly program As ProgramBehindTheCheck

    Public Sub New(ByVal program_ As ProgramBehindTheCheck)
        program = program_
    End Sub

    Private Function callMain(ByVal name As String, ByVal ParamArray args() As Object) As Object
        Dim m As MethodInfo = GetType(Main).GetMethod(name, BindingFlags.Instance Or BindingFlags.NonPublic)
        Return program.main.Invoke(Function() m.Invoke(program.main, args))
    End Function

    Private Function recorderProcess() As Process
        Return CType(GetType(Main).GetField("raldadorRecordProcess", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(program.main), Process)
    End Function

    ' Without the recorder the program finds no recorder process (and says the recorder is not
    ' installed); with it running, a start reaches it with the file name and the window's place
    ' and size, and a stop ends the recording.
    <Fact>
    Public Sub record_and_stop_commands_reach_the_running_recorder()
        callMain("findRaldadorRecordProcess")
        Assert.Null(recorderProcess())

        Dim file As String = Path.Combine(Path.GetTempPath(), "1430_2m_Hcap_Chase.mp4")
        Dim recorder As Process = Process.Start(New ProcessStartInfo("mono", """" & GetType(RaldadorRecordIRemote.IRaldadorRecord).Assembly.Location & """") With {.UseShellExecute = False, .RedirectStandardOutput = True})
        Try
            recorder.StandardOutput.ReadLine() ' it serves once it has said so
            callMain("findRaldadorRecordProcess")
            Assert.Equal(recorder.Id, recorderProcess().Id)
            Assert.True(CBool(callMain("startScreenRecording", file, "", 22, 30, 1014, 442, 0, 0, 0, 0, 10, "Display 0", "")))
            Assert.StartsWith("placeholder of a screen recording: screen Display 0, x 22, y 30, width 1014, height 442", IO.File.ReadAllText(file))
            Assert.True(CBool(callMain("startScreenRecording", "", "", 0, 0, 0, 0, 0, 0, 0, 0, 0, "", "")))
            Assert.Contains("stopped", IO.File.ReadAllText(file))
        Finally
            If Not recorder.HasExited Then recorder.Kill()
            IO.File.Delete(file)
        End Try
    End Sub

End Class
