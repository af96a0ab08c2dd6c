' Calls the currency rates client at the address that App.config gives (the stand-in of stubs/FxRatesService).
Module Program
    Sub Main()
        Dim client As New ValiutuKursai.lbEuroWS.FxRates()
        Console.WriteLine("Endpoint: " & client.Url)
        Console.WriteLine("Currencies: " & client.getCurrencyList().OuterXml)
        Console.WriteLine("Current EU rates: " & client.getCurrentFxRates("EU").OuterXml)
        Console.WriteLine("EU rates of 2026-12-11: " & client.getFxRates("EU", "2026-12-11").OuterXml)
        Console.WriteLine("USD 2026-12-01..2026-12-31: " & client.getFxRatesForCurrency("EU", "USD", "2026-12-01", "2026-12-31").OuterXml)
        ' Without this wait, Main could return before the completed handler runs, and the test's
        ' check for the async line would fail.
        Dim done As New Threading.ManualResetEvent(False)
        AddHandler client.getCurrentFxRatesCompleted,
            Sub(sender, e)
                Console.WriteLine("Async current LT rates: " & e.Result.OuterXml)
                done.Set()
            End Sub
        client.getCurrentFxRatesAsync("LT")
        done.WaitOne()
        Try
            ' No row has type XX, so the server answers with a SOAP fault, and the proxy raises it
            ' here as a SoapException that carries the fault string.
            client.getFxRates("XX", "2026-12-11")
        Catch ex As System.Web.Services.Protocols.SoapException
            Console.WriteLine("Unknown type: " & ex.Message)
        End Try
    End Sub
End Module
