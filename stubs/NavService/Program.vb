' A stand-in for the government's online invoice service, for tests and tries on this machine only.
' Start: mono NavService.exe PORT [data file]; it serves http://127.0.0.1:PORT/invoiceService/ + operation.
Module Program

    Sub Main(args As String())
        If args.Length = 0 Then
            Console.WriteLine("Használat: NavService.exe PORT [adatfájl]")
            Return
        End If
        Dim dataFile As String = If(args.Length > 1, args(1), IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "NavServiceData.xml"))
        Dim host As New NavServiceHost(CInt(args(0)), dataFile)
        host.Start()
        Console.WriteLine("NavService: " & host.Url)
        Threading.Thread.Sleep(Threading.Timeout.Infinite)
    End Sub

End Module
