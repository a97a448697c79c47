Imports System.IO.Pipes
Imports System.Threading


''' <summary>
''' Accepts clients on an outbound-only events pipe, with one listener thread per waiting
''' connection, and passes each connected pipe to comClientEventServerClient.
''' </summary>
Public Class ComClientEventServer
#Region "Globals"
    Private outClientConnected As Boolean
    Private threadId As Integer
    Private pipeName As String


#End Region

    ''' <summary>
    ''' The pipe name combines a fixed prefix, chosen by newAPIServer, with My.Settings.comPort.
    ''' </summary>
    Public Sub New(newAPIServer As Boolean)
        If newAPIServer Then
            Select Case 1
                Case 1
                    pipeName = String.Format("raldador_api_events_server_{0}", My.Settings.comPort)
                Case 2
                    pipeName = String.Format("raldador_betdaq_api_events_server_{0}", My.Settings.comPort)

            End Select
        Else
            Select Case 1
                Case 1
                    pipeName = String.Format("raldador_com_events_server_{0}", My.Settings.comPort)
                Case 2
                    pipeName = String.Format("raldador_betdaq_com_events_server_{0}", My.Settings.comPort)
            End Select

        End If

        startOutPipeListen(newAPIServer)
    End Sub

    Private Sub outPipeListen(newAPIServer As Boolean)
        Dim thrName = Threading.Thread.CurrentThread.Name
        Dim outPipeServer As NamedPipeServerStream = Nothing
        Dim nextListening As Boolean = False
        Try
            ' Up to 200 instances of this pipe name may exist at once, one per connected or
            ' waiting client.
            outPipeServer = New NamedPipeServerStream(pipeName, PipeDirection.Out, 200)
            logDiagnostic(Nothing, String.Format("Waiting for client connection to {0} on thread:{1}", pipeName, thrName))
            outPipeServer.WaitForConnection()
            outClientConnected = True
            ' Starts the next listener as soon as a client connects, so another client can connect
            ' while this thread serves this one.
            startOutPipeListen(newAPIServer)
            nextListening = True
            Dim ip = New comClientEventServerClient(newAPIServer)
            logDiagnostic(Nothing, String.Format("Client connected to {0} on thread:{1}", pipeName, thrName))
            ' Blocks this thread for the life of the client connection.
            ip.handleOutPipeClient(outPipeServer, newAPIServer)
        Catch e As Exception
            logDiagnostic(Nothing, e.ToString)
            ' As for the request pipes, a failed connection starts the next listener.
            If outPipeServer IsNot Nothing And Not nextListening And TypeOf e Is IO.IOException Then startOutPipeListen(newAPIServer)
        Finally
            ' The pipe is disposed on every exit, after the client handler returns or fails.
            If outPipeServer IsNot Nothing Then outPipeServer.Dispose()
        End Try

    End Sub

    Private Sub startOutPipeListen(newAPIServer As Boolean)
        Dim t = New Thread(AddressOf outPipeListen) With {.IsBackground = True}
        ' Numbers the threads outPipeListen1, outPipeListen2 and so on; the name appears in the
        ' diagnostic log lines.
        threadId += 1
        t.Name = String.Format("outPipeListen{0}", threadId)
        t.Start(newAPIServer)
    End Sub

End Class
