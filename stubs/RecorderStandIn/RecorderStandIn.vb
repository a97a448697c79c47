' A plain stand-in of the vendor's screen recorder, a separate program that these machines lack.
' It serves the recorder's remoting interface (RaldadorRecordIRemote.IRaldadorRecord) on the IPC
' channel raldador_record_server and records nothing: a start writes a placeholder file under
' each name it is given, saying which window it stands for, and a stop (or the length limit)
' closes it. Each command is written to the console.
'   mono RaldadorRecord.exe
' runs it until it is stopped.
Imports System.IO
Imports System.Runtime.Remoting
Imports System.Runtime.Remoting.Channels
Imports System.Runtime.Remoting.Channels.Ipc
Imports RaldadorRecordIRemote

Public Class Recorder
    Inherits MarshalByRefObject
    Implements IRaldadorRecord

    Private ReadOnly sync As New Object
    Private files As New List(Of String)
    Private limitTimer As Threading.Timer

    Public ReadOnly Property processId As Integer Implements IRaldadorRecord.processId
        Get
            Return Process.GetCurrentProcess.Id
        End Get
    End Property

    Public ReadOnly Property recording As Boolean Implements IRaldadorRecord.recording
        Get
            SyncLock sync
                Return files.Count > 0
            End SyncLock
        End Get
    End Property

    Public Function startRecording(ByVal file1 As String, ByVal screen1 As String, ByVal x1 As Integer, ByVal y1 As Integer, ByVal width1 As Integer, ByVal height1 As Integer,
                                   ByVal file2 As String, ByVal screen2 As String, ByVal x2 As Integer, ByVal y2 As Integer, ByVal width2 As Integer, ByVal height2 As Integer, ByVal limit As Integer) As Boolean Implements IRaldadorRecord.startRecording
        SyncLock sync
            If files.Count > 0 OrElse file1 = "" Then Return False
            startFile(file1, screen1, x1, y1, width1, height1)
            If file2 <> "" Then startFile(file2, screen2, x2, y2, width2, height2)
            If limit > 0 Then limitTimer = New Threading.Timer(Sub() stopRecording(), Nothing, limit * 60000, Threading.Timeout.Infinite)
            Console.WriteLine("{0:HH:mm:ss} recording, limit {1} min", Date.Now, limit)
            Return True
        End SyncLock
    End Function

    Public Function stopRecording() As Boolean Implements IRaldadorRecord.stopRecording
        SyncLock sync
            If Not IsNothing(limitTimer) Then limitTimer.Dispose()
            limitTimer = Nothing
            For Each f As String In files
                File.AppendAllText(f, String.Format("stopped {0:yyyy-MM-dd HH:mm:ss}{1}", Date.Now, Environment.NewLine))
                Console.WriteLine("{0:HH:mm:ss} stopped {1}", Date.Now, f)
            Next
            files.Clear()
            Return True
        End SyncLock
    End Function

    ''' <summary>
    ''' The names come as the program makes them on Windows: their backslashes part folders here too.
    ''' </summary>
    Private Sub startFile(ByVal name As String, ByVal screenName As String, ByVal x As Integer, ByVal y As Integer, ByVal width As Integer, ByVal height As Integer)
        Dim path As String = name.Replace("\"c, IO.Path.DirectorySeparatorChar)
        Directory.CreateDirectory(IO.Path.GetDirectoryName(IO.Path.GetFullPath(path)))
        File.WriteAllText(path, String.Format("placeholder of a screen recording: screen {0}, x {1}, y {2}, width {3}, height {4}{5}started {6:yyyy-MM-dd HH:mm:ss}{5}",
                                              screenName, x, y, width, height, Environment.NewLine, Date.Now))
        files.Add(path)
        Console.WriteLine("{0:HH:mm:ss} record {1} screen {2} at {3},{4} size {5}x{6}", Date.Now, name, screenName, x, y, width, height)
    End Sub

    ''' <summary>
    ''' Served for as long as the recorder runs.
    ''' </summary>
    Public Overrides Function InitializeLifetimeService() As Object
        Return Nothing
    End Function

End Class

Module Program

    Sub Main()
        ChannelServices.RegisterChannel(New IpcChannel("raldador_record_server"), False)
        RemotingServices.Marshal(New Recorder, "RaldadorRecord", GetType(IRaldadorRecord))
        Console.WriteLine("screen recorder stand-in on ipc://raldador_record_server/RaldadorRecord")
        Threading.Thread.Sleep(Threading.Timeout.Infinite)
    End Sub

End Module
