' A stand-in for SQL Server, not a database: it keeps one settings value in memory (see TdsServerHost).
' Start: mono TdsServer.exe [port]   (listens on 127.0.0.1, port 14330 when none is given; Ctrl+C stops it)
Imports System.Threading

Module Program
    Sub Main(ByVal args() As String)
        Dim port As Integer = If(args.Length > 0, CInt(args(0)), 14330)
        Dim host As New TdsServerHost(port)
        host.Start()
        Console.WriteLine("TDS stand-in (not a database) listening on 127.0.0.1:" & host.Port)
        Thread.Sleep(Timeout.Infinite)
    End Sub
End Module
