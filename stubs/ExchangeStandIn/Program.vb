' The console start of the exchange stand-in for local runs:
'   ExchangeStandIn.exe port seedFile [startingBalance]
' listens on 127.0.0.1:port, seeded from the seed file, and writes each request's operation to
' the console until it is stopped.
Imports System.Globalization

Module Program

    Sub Main(ByVal args() As String)
        If args.Length < 2 Then
            Console.Error.WriteLine("usage: ExchangeStandIn port seedFile [startingBalance]")
            Environment.Exit(2)
        End If
        Dim balance As Double = If(args.Length > 2, Double.Parse(args(2), CultureInfo.InvariantCulture), 1000)
        Dim exchange As New StandInExchange(balance)
        exchange.loadSeed(args(1))
        exchange.logWriter = Console.Out
        exchange.start(CInt(args(0)))
        Console.WriteLine("exchange stand-in at " & exchange.baseAddress)
        Threading.Thread.Sleep(Threading.Timeout.Infinite)
    End Sub

End Module
