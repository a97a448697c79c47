Imports System.IO.Pipes
Imports System.Threading
Imports Betting_Assistant
Imports Xunit

''' <summary>
''' Part 005's request client against the program's own automation server: each test listens on
''' the raldador_api_server pipe of the default port and hands the connection to ComClientComClass
''' with a RemoteLibNew, as APIRemoteLib does for Main.newServer. The client is left open: it closes
''' only when the program's events pipe tells it to.
''' </summary>
Public Class AutomationServerTests

    Private Shared Sub serveOneClient()
        Dim pipe As New NamedPipeServerStream("raldador_api_server_8000", PipeDirection.InOut, 200)
        Dim th As New Thread(Sub()
                                 pipe.WaitForConnection()
                                 Dim fromServer As New ComClientComClass(pipe, "test", New RemoteLibNew)
                             End Sub) With {.IsBackground = True}
        th.Start()
    End Sub

    <Fact>
    Public Sub baVersion_is_answered_with_the_program_version()
        serveOneClient()
        Dim client As New BA_COM_Betfair.PipeRequestClient(1)

        Dim reply = client.callAPIFunction("baVersion", 0)

        Assert.Equal(Module1.programVersion, reply("result"))
        Assert.NotEqual("", CStr(reply("result")))
    End Sub

    ' A call that leaves out the function's argument is answered as one that gives it.
    <Fact>
    Public Sub baVersion_without_its_argument_is_answered_with_the_program_version()
        serveOneClient()
        Dim client As New BA_COM_Betfair.PipeRequestClient(3)

        Dim reply = client.callAPIFunction("baVersion")

        Assert.Equal(Module1.programVersion, reply("result"))
    End Sub

    <Fact>
    Public Sub an_unknown_function_is_answered_FUNCTION_NOT_FOUND()
        serveOneClient()
        Dim client As New BA_COM_Betfair.PipeRequestClient(2)

        Dim reply = client.callAPIFunction("noSuchFunction", 0)

        Assert.Equal("FUNCTION_NOT_FOUND", reply("result"))
    End Sub
End Class
