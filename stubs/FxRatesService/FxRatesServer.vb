' Stand-in for the currency rates web service: answers getCurrencyList, getCurrentFxRates, getFxRates and
' getFxRatesForCurrency over SOAP on a loopback address, selecting from the rates file it is given.
Imports System.Globalization
Imports System.IO
Imports System.Net
Imports System.Text
Imports System.Xml.Linq

Public Class FxRatesServer
    Private Shared ReadOnly Soap As XNamespace = "http://schemas.xmlsoap.org/soap/envelope/"
    Private Shared ReadOnly Service As XNamespace = "http://www.lb.lt/WebServices/FxRates"

    Private ReadOnly rates As List(Of String())
    Private ReadOnly listener As New HttpListener()

    ''' <summary>Starts answering on prefix (such as http://localhost:8731/) from the rates file.</summary>
    Public Sub New(prefix As String, ratesFile As String)
        rates = File.ReadAllLines(ratesFile).Skip(1).Where(Function(l) l.Trim() <> "").Select(Function(l) l.Split(";"c)).ToList()
        listener.Prefixes.Add(prefix)
        listener.Start()
        listener.BeginGetContext(AddressOf OnRequest, Nothing)
    End Sub

    Public Sub [Stop]()
        listener.Close()
    End Sub

    Private Sub OnRequest(result As IAsyncResult)
        Dim context As HttpListenerContext
        Try
            context = listener.EndGetContext(result)
            listener.BeginGetContext(AddressOf OnRequest, Nothing)
        Catch ex As ObjectDisposedException
            Return
        Catch ex As HttpListenerException
            Return
        End Try
        Dim body As XElement
        Try
            Dim operation As XElement = XDocument.Load(context.Request.InputStream).Root.Element(Soap + "Body").Elements().First()
            body = New XElement(Service + (operation.Name.LocalName + "Response"),
                                New XElement(Service + (operation.Name.LocalName + "Result"), Answer(operation)))
            context.Response.StatusCode = 200
        Catch ex As Exception
            body = New XElement(Soap + "Fault", New XElement("faultcode", "soap:Client"), New XElement("faultstring", ex.Message), New XElement("detail"))
            context.Response.StatusCode = 500
        End Try
        Dim envelope As New XElement(Soap + "Envelope", New XAttribute(XNamespace.Xmlns + "soap", Soap), New XElement(Soap + "Body", body))
        Dim bytes As Byte() = Encoding.UTF8.GetBytes("<?xml version=""1.0"" encoding=""utf-8""?>" & envelope.ToString(SaveOptions.DisableFormatting))
        context.Response.ContentType = "text/xml; charset=utf-8"
        context.Response.OutputStream.Write(bytes, 0, bytes.Length)
        context.Response.Close()
    End Sub

    Private Function Answer(operation As XElement) As XElement
        Dim arg = Function(name As String) CStr(operation.Element(Service + name))
        Select Case operation.Name.LocalName
            Case "getCurrencyList"
                Return New XElement("Currencies", rates.Select(Function(r) r(2)).Distinct().OrderBy(Function(c) c).Select(Function(c) New XElement("Ccy", c)))
            Case "getCurrentFxRates"
                Dim ofType = OfRateType(arg("tp"))
                Dim newest As String = ofType.Max(Function(r) r(1))
                Return RateList(ofType.Where(Function(r) r(1) = newest))
            Case "getFxRates"
                Dim day As String = ParseDate(arg("dt"))
                Return RateList(OfRateType(arg("tp")).Where(Function(r) r(1) = day))
            Case "getFxRatesForCurrency"
                Dim dayFrom As String = ParseDate(arg("dtFrom"))
                Dim dayTo As String = ParseDate(arg("dtTo"))
                Return RateList(OfRateType(arg("tp")).Where(Function(r) r(2) = arg("ccy") AndAlso
                    String.CompareOrdinal(r(1), dayFrom) >= 0 AndAlso String.CompareOrdinal(r(1), dayTo) <= 0))
            Case Else
                Throw New InvalidOperationException("Unknown operation " & operation.Name.LocalName)
        End Select
    End Function

    Private Function OfRateType(tp As String) As List(Of String())
        Dim ofType = rates.Where(Function(r) r(0) = tp).ToList()
        If ofType.Count = 0 Then Throw New ArgumentException("Unknown rate type '" & tp & "'")
        Return ofType
    End Function

    Private Shared Function ParseDate(text As String) As String
        Dim day As Date
        If Not Date.TryParseExact(text, "yyyy-MM-dd", CultureInfo.InvariantCulture, DateTimeStyles.None, day) Then
            Throw New ArgumentException("Date '" & text & "' is not yyyy-MM-dd")
        End If
        Return day.ToString("yyyy-MM-dd", CultureInfo.InvariantCulture)
    End Function

    Private Shared Function RateList(rows As IEnumerable(Of String())) As XElement
        Return New XElement("FxRates", rows.Select(Function(r) New XElement("FxRate",
            New XElement("Tp", r(0)), New XElement("Dt", r(1)), New XElement("Ccy", r(2)), New XElement("Amt", r(3)))))
    End Function
End Class
