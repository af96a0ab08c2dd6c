Imports System.Net
Imports System.Net.Sockets
Imports System.Web.Services.Protocols
Imports ValiutuKursai.lbEuroWS

Public Class FxRatesClientTests
    Implements IDisposable

    ''' <summary>
    ''' Every count and amount asserted below depends on the rows of this rates.csv beside the test
    ''' assembly.
    ''' </summary>
    Private Shared ReadOnly RatesFile As String = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "rates.csv")
    ''' <summary>
    ''' xUnit builds a new instance for each test, so each test starts its own server on 8741 and
    ''' Dispose stops it; two live instances would clash on the same prefix.
    ''' </summary>
    Private ReadOnly server As New FxRatesService.FxRatesServer("http://localhost:8741/", RatesFile)

    ''' <summary>
    ''' Settings are read from the test runner's own .config here, so the tests point the setting at
    ''' the stand-in in memory; the example's test takes the .config route.
    ''' </summary>
    Public Sub New()
        ' Overwriting the setting on the shared MySettings.Default instance makes every FxRates
        ' built later in this process use the 8741 address, as the Url test confirms.
        Dim settings As Type = GetType(FxRates).Assembly.GetType("ValiutuKursai.lbEuroWS.My.MySettings")
        Dim defaults As System.Configuration.ApplicationSettingsBase = CType(settings.GetProperty("Default").GetValue(Nothing), System.Configuration.ApplicationSettingsBase)
        defaults("ValiutuKursai_lbEuroWS_FxRates") = "http://localhost:8741/FxRates.asmx"
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        server.Stop()
    End Sub

    ''' <summary>
    ''' Counts only direct child nodes of the returned node, not deeper descendants.
    ''' </summary>
    Private Shared Function Items(node As Xml.XmlNode) As Integer
        Return node.ChildNodes.Count
    End Function

    <Fact>
    Public Sub ExampleReadsItsEndpointFromConfigAndCallsEachOperation()
        ' The example's App.config names port 8731, so a second server runs there beside the 8741
        ' one that the class starts.
        Dim exampleServer As New FxRatesService.FxRatesServer("http://localhost:8731/", RatesFile)
        Try
            ' Goes up five folders from the test output folder and expects the example to be
            ' already built for Debug net48, because it is run from there under mono.
            Dim folder As String = IO.Path.GetFullPath(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "../../../../../003_ValiutuKursailbEuroWS/example/bin/Debug/net48"))
            Dim start As New Diagnostics.ProcessStartInfo("mono", "FxRatesExample.exe") With {.WorkingDirectory = folder, .UseShellExecute = False, .RedirectStandardOutput = True}
            Dim output As String
            Using example As Diagnostics.Process = Diagnostics.Process.Start(start)
                ' Reading all of stdout before WaitForExit keeps the child from blocking on a full
                ' redirected pipe.
                output = example.StandardOutput.ReadToEnd()
                example.WaitForExit()
                Assert.Equal(0, example.ExitCode)
            End Using
            Assert.StartsWith("Endpoint: http://localhost:8731/FxRates.asmx", output)
            Assert.Contains("Async current LT rates: <FxRates", output)
            Assert.Contains("Unknown type: Unknown rate type 'XX'", output)
        Finally
            exampleServer.Stop()
        End Try
    End Sub

    <Fact>
    Public Sub EachCallAnswersWithSeveralItems()

        Dim client As New FxRates()
        Assert.Equal(3, Items(client.getCurrencyList()))
        ' The current rates are those of the newest EU date in the file, here 2026-12-14, and that
        ' day has three entries.
        Assert.Equal("2026-12-14", client.getCurrentFxRates("EU").SelectSingleNode("//Dt").InnerText)
        Assert.Equal(3, Items(client.getCurrentFxRates("EU")))
        ' Only rows of type LT dated exactly 2026-12-11 count, and there are two.
        Assert.Equal(2, Items(client.getFxRates("LT", "2026-12-11")))
        Dim usd As Xml.XmlNode = client.getFxRatesForCurrency("EU", "USD", "2026-12-01", "2026-12-31")
        ' Dates in the range are compared as yyyy-MM-dd strings, and the two December USD rows
        ' come back in file order, so the amounts are compared in that order.
        Assert.Equal({"1.0498", "1.0512"}, usd.SelectNodes("//Amt").Cast(Of Xml.XmlNode)().Select(Function(n) n.InnerText))
    End Sub

    <Fact>
    Public Sub AsyncFormsRaiseTheirCompletedEvents()
        Dim client As New FxRates()
        Dim results As New Concurrent.ConcurrentDictionary(Of String, Integer)
        ' Each of the four handlers signals once, and the 20-second Wait makes a completed event
        ' that never fires fail the test instead of hanging it.
        Dim done As New CountdownEvent(4)
        Dim record = Sub(name As String, result As Xml.XmlNode)
                         results(name) = Items(result)
                         done.Signal()
                     End Sub
        AddHandler client.getCurrencyListCompleted, Sub(s, e) record("list", e.Result)
        AddHandler client.getCurrentFxRatesCompleted, Sub(s, e) record("current", e.Result)
        AddHandler client.getFxRatesCompleted, Sub(s, e) record("day", e.Result)
        AddHandler client.getFxRatesForCurrencyCompleted, Sub(s, e) record("range", e.Result)
        ' Each pending async call gets its own user state, so the four calls can be outstanding at
        ' once without colliding.
        client.getCurrencyListAsync(1)
        client.getCurrentFxRatesAsync("LT", 2)
        client.getFxRatesAsync("EU", "2026-12-14", 3)
        client.getFxRatesForCurrencyAsync("LT", "GBP", "2026-12-01", "2026-12-31", 4)
        Assert.True(done.Wait(20000))
        ' The expected counts are 3 currencies, 2 current LT rates, 3 EU rates on 2026-12-14 and 2
        ' LT GBP rates in December.
        Assert.Equal({3, 2, 3, 2}, {results("list"), results("current"), results("day"), results("range")})
    End Sub

    <Fact>
    Public Sub CancelAsyncCancelsAPendingCall()
        ' Port 0 gets a free port, and this listener never accepts or answers, so the call stays
        ' pending until it is cancelled.
        Dim silent As New TcpListener(IPAddress.Loopback, 0)
        silent.Start()
        Try
            Dim client As New FxRates()
            client.Url = "http://localhost:" & CType(silent.LocalEndpoint, IPEndPoint).Port & "/FxRates.asmx"
            Dim cancelled As Boolean = False
            Dim done As New ManualResetEvent(False)
            AddHandler client.getCurrencyListCompleted, Sub(s, e)
                                                           cancelled = e.Cancelled
                                                           done.Set()
                                                       End Sub
            Dim state As New Object()
            client.getCurrencyListAsync(state)
            ' CancelAsync finds the pending call by the same state object that was passed to
            ' getCurrencyListAsync.
            client.CancelAsync(state)
            Assert.True(done.WaitOne(20000))
            Assert.True(cancelled)
        Finally
            silent.Stop()
        End Try
    End Sub

    <Fact>
    Public Sub FaultsReachTheCaller()
        Dim client As New FxRates()
        Assert.Contains("'XX'", Assert.Throws(Of SoapException)(Function() client.getCurrentFxRates("XX")).Message)
        Assert.Throws(Of SoapException)(Function() client.getFxRates("EU", "14.12.2026"))
        Dim failure As Exception = Nothing
        Dim done As New ManualResetEvent(False)
        AddHandler client.getFxRatesForCurrencyCompleted, Sub(s, e)
                                                             failure = e.Error
                                                             done.Set()
                                                         End Sub
        ' An async fault is not thrown; it arrives as e.Error in the completed event.
        client.getFxRatesForCurrencyAsync("EU", "USD", "bad", "2026-12-31")
        Assert.True(done.WaitOne(20000))
        Assert.IsType(Of SoapException)(failure)
    End Sub

    <Fact>
    Public Sub LocalUrlSwitchesDefaultCredentialsOnUntilARemoteOneReplacesIt()
        Dim client As New FxRates()
        Assert.Equal("http://localhost:8741/FxRates.asmx", client.Url)
        ' A local address from the settings turns UseDefaultCredentials on, and assigning another
        ' local one keeps it on.
        Assert.True(client.UseDefaultCredentials)
        client.Url = "http://localhost:8742/FxRates.asmx"
        Assert.True(client.UseDefaultCredentials)
        client.Url = "http://rates.example/FxRates.asmx"
        ' Assigning a non-local address turns it off again.
        Assert.False(client.UseDefaultCredentials)

        Dim chosen As New FxRates()
        ' Setting it explicitly before the remote address is assigned makes the setting survive
        ' that change.
        chosen.UseDefaultCredentials = True
        chosen.Url = "http://rates.example/FxRates.asmx"
        Assert.True(chosen.UseDefaultCredentials)
    End Sub
End Class
