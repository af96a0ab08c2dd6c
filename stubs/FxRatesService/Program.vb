' Stand-in for the currency rates web service, started from the README:
'   mono FxRatesService.exe [prefix, default http://localhost:8731/] [rates file, default rates.csv beside the program]
Module Program
    Sub Main(args As String())
        Dim prefix As String = If(args.Length > 0, args(0), "http://localhost:8731/")
        Dim ratesFile As String = If(args.Length > 1, args(1), IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "rates.csv"))
        Dim server As New FxRatesServer(prefix, ratesFile)
        Console.WriteLine("FxRates stand-in on " & prefix & " (Ctrl+C ends it)")
        Threading.Thread.Sleep(Threading.Timeout.Infinite)
    End Sub
End Module
