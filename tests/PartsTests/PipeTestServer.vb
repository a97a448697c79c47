Imports System.IO
Imports System.IO.Pipes
Imports System.Threading

''' <summary>
''' Plays the program's side of an automation pipe for one client connection: each request line
''' read is recorded and answered with the line that the test's function gives for it.
''' </summary>
Public Class PipeTestServer
    Implements IDisposable

    Public ReadOnly Requests As New List(Of String)
    Private ReadOnly pipe As NamedPipeServerStream
    Private ReadOnly worker As Thread

    Public Sub New(ByVal pipeName As String, ByVal answer As Func(Of String, String))
        pipe = New NamedPipeServerStream(pipeName, PipeDirection.InOut, 1)
        worker = New Thread(Sub() serve(answer)) With {.IsBackground = True}
        worker.Start()
    End Sub

    Private Sub serve(ByVal answer As Func(Of String, String))
        Try
            pipe.WaitForConnection()
            Dim reader As New StreamReader(pipe)
            Dim writer As New StreamWriter(pipe)
            Do
                Dim line As String = reader.ReadLine()
                If line Is Nothing Then Exit Do
                SyncLock Requests
                    Requests.Add(line)
                End SyncLock
                writer.WriteLine(answer(line))
                writer.Flush()
            Loop
        Catch ex As IOException
        Catch ex As ObjectDisposedException
        End Try
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        pipe.Dispose()
    End Sub
End Class
