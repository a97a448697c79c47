' The console start of the licence service stand-in for local runs:
'   LicenceStandIn.exe port
' listens on 127.0.0.1:port, refuses every check, and writes each operation it receives to the
' console until it is stopped.
Module Program

    Sub Main(ByVal args() As String)
        If args.Length < 1 Then
            Console.Error.WriteLine("usage: LicenceStandIn port")
            Environment.Exit(2)
        End If
        Dim service As New LicenceService(CInt(args(0)))
        Console.WriteLine("licence stand-in at " & service.Url)
        Dim seen As Integer = 0
        Do
            Threading.Thread.Sleep(200)
            SyncLock service.Requests
                For i As Integer = seen To service.Requests.Count - 1
                    Console.WriteLine(Date.UtcNow.ToString("HH:mm:ss.fff") & " " & service.Requests(i).Key & " " & String.Join(" ", service.Requests(i).Value.Select(Function(p) p.Key & "=" & p.Value)))
                Next
                seen = service.Requests.Count
            End SyncLock
        Loop
    End Sub

End Module
