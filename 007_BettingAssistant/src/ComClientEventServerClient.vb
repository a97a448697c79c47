' Relays event messages to one client over an outgoing named pipe. The constructor subscribes
' writeEvent to the shared eventMsgReady event, and writeEvent queues each message under
' msgQueueSync and sets msgReady. handleOutPipeClient waits on msgReady, takes the whole queue and
' writes each message as a line, stopping on "shutdown" or a pipe error.
Imports System.IO.Pipes
Imports System.IO
Imports System.Threading

Class ComClientEventServerClient
    Private msgQueue As New ArrayList
    ''' <summary>
    ''' Manual reset, so it stays signalled until the writer resets it, and writes that arrive while
    ''' a batch is being sent are not lost.
    ''' </summary>
    Private msgReady As New ManualResetEvent(False)
    Dim msgQueueSync As New Object
    Dim pipeName As String

    Public Sub New(ByVal newAPIServer As Boolean)
        If newAPIServer Then
            Select Case 1
                Case 1
                    pipeName = $"raldador_api_events_server_{My.Settings.comPort}"
                Case 2
                    pipeName = $"raldador_betdaq_api_events_server_{My.Settings.comPort}"
            End Select

            AddHandler APIRemoteLib.eventMsgReady, AddressOf writeEvent
        Else
            Select Case 1
                Case 1
                    pipeName = String.Format("raldador_com_events_server_{0}", My.Settings.comPort)
                Case 2
                    pipeName = String.Format("raldador_betdaq_com_events_server_{0}", My.Settings.comPort)
            End Select

            AddHandler ComRemoteLib.eventMsgReady, AddressOf writeEvent
        End If
    End Sub

    Public Sub handleOutPipeClient(pipeServerOut As NamedPipeServerStream, newAPIServer As Boolean)
        Dim sw As New StreamWriter(pipeServerOut)

        Try
            While (True)
                If msgReady.WaitOne() Then
                    Dim msgQueue_ As ArrayList

                    ' The event is reset before the queue is copied, so a message added after the
                    ' copy sets it again and the next WaitOne returns instead of leaving that
                    ' message queued.
                    msgReady.Reset()
                    SyncLock msgQueueSync
                        msgQueue_ = msgQueue.Clone
                        msgQueue.Clear()
                    End SyncLock

                    Do While msgQueue_.Count > 0

                        ' A "shutdown" message drops everything after it in the batch, closes the
                        ' pipe and leaves the outer loop.
                        If (msgQueue_(0) = "shutdown") Then
                            msgQueue_.Clear()
                            logDiagnostic(Nothing, String.Format("Disconnecting {0}", pipeName), Nothing)
                            pipeServerOut.Close()
                            Exit While
                        End If

                        sw.WriteLine(msgQueue_(0))
                        sw.Flush()
                        msgQueue_.RemoveAt(0)
                    Loop
                End If
            End While
        Catch ex As IO.IOException
            ' Only this HResult is logged as a likely client disconnect; any other IO error is
            ' logged in full.
            If ex.HResult = -2147024664 Then
                logDiagnostic(Nothing, String.Format("Broken pipe. Probably client disconnected. {0}", pipeName), Nothing)
            Else
                logDiagnostic(Nothing, ex.ToString, Nothing)
            End If
        Catch ex As Exception
            logDiagnostic(Nothing, ex.ToString, Nothing)
        End Try

        logDiagnostic(Nothing, String.Format("Disconnected raldador_com_events_server_{0}", My.Settings.comPort), Nothing)
        ' Unsubscribing stops writeEvent from queuing messages for a client that is gone, and
        ' newAPIServer must match the constructor's value for the same handler to be removed.
        If newAPIServer Then
            RemoveHandler APIRemoteLib.eventMsgReady, AddressOf writeEvent
        Else
            RemoveHandler ComRemoteLib.eventMsgReady, AddressOf writeEvent
        End If
    End Sub

    Public Sub writeEvent(msg As String)
        SyncLock msgQueueSync
            msgQueue.Add(msg)
        End SyncLock
        msgReady.Set()
    End Sub
End Class
