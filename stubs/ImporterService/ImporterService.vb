' Stand-in for the Krediidihaldus importer web service: answers the four operations of the ImporterSoap
' contract over HTTPS on localhost, for one account. Usage: ImporterService PORT USERNAME PASSWORD
Imports System.Net

''' <summary>
''' Runs a SOAP service on an HttpListener: a background thread takes each request and answers it
''' until Stop closes the listener and GetContext throws. Every other operation must carry the
''' configured username and password. Customers are kept by externalId, an invoice is refused unless
''' its customer was sent first, and transactions are kept as sent. Failures come back as SOAP
''' faults with HTTP 500, and __construct gets an empty response.
''' </summary>
Public Class ImporterService
    Private Shared ReadOnly Soap As XNamespace = "http://schemas.xmlsoap.org/soap/envelope/"
    Private Shared ReadOnly Importer As XNamespace = "https://www.krediidihaldus.ee/importer/"
    Private ReadOnly mListener As New HttpListener
    Private ReadOnly mUserName As String
    Private ReadOnly mPassword As String
    ''' <summary>The records taken, each as its fields by name; customers by externalId.</summary>
    Public ReadOnly Customers As New Dictionary(Of String, Dictionary(Of String, String))
    Public ReadOnly Invoices As New List(Of Dictionary(Of String, String))
    Public ReadOnly Transactions As New List(Of Dictionary(Of String, String))

    Public Shared Sub Main(args As String())
        Dim service As New ImporterService(CInt(args(0)), args(1), args(2))
        service.Start()
        Console.WriteLine("Krediidihaldus importer stand-in on https://localhost:{0}/", args(0))
        Threading.Thread.Sleep(Threading.Timeout.Infinite)
    End Sub

    Public Sub New(port As Integer, userName As String, password As String)
        mListener.Prefixes.Add("https://localhost:" & port & "/")
        mUserName = userName
        mPassword = password
    End Sub

    Public Sub Start()
        mListener.Start()
        Dim serve As New Threading.Thread(
            Sub()
                Do
                    Dim context As HttpListenerContext
                    Try
                        context = mListener.GetContext()
                    Catch ex As Exception ' closed by Stop
                        Exit Do
                    End Try
                    Answer(context)
                Loop
            End Sub) With {.IsBackground = True}
        serve.Start()
    End Sub

    Public Sub [Stop]()
        mListener.Close()
    End Sub

    ''' <summary>Answers one SOAP request: the operation's response, or a fault (HTTP 500) with the reason.</summary>
    Private Sub Answer(context As HttpListenerContext)
        Dim reply As XElement
        context.Response.StatusCode = 200
        Try
            Dim operation As XElement = XDocument.Load(context.Request.InputStream).Root.Element(Soap + "Body").Elements().First()
            reply = New XElement(Importer + (operation.Name.LocalName & "Response"), New XAttribute(XNamespace.Xmlns + "ns", Importer), Take(operation))
        Catch ex As Exception
            context.Response.StatusCode = 500
            reply = New XElement(Soap + "Fault", New XElement("faultcode", "SOAP-ENV:Client"), New XElement("faultstring", ex.Message))
        End Try
        Dim envelope As New XElement(Soap + "Envelope", New XAttribute(XNamespace.Xmlns + "SOAP-ENV", Soap), New XElement(Soap + "Body", reply))
        Dim body As Byte() = Text.Encoding.UTF8.GetBytes(envelope.ToString(SaveOptions.DisableFormatting))
        context.Response.ContentType = "text/xml; charset=utf-8"
        context.Response.OutputStream.Write(body, 0, body.Length)
        context.Response.Close()
    End Sub

    ''' <summary>Checks the account of the operation's record and keeps the record; its answer is the return element.</summary>
    Private Function Take(operation As XElement) As XElement
        If operation.Name.LocalName = "__construct" Then Return Nothing
        Dim record As Dictionary(Of String, String) = operation.Elements().First().Elements().ToDictionary(Function(field) field.Name.LocalName, Function(field) field.Value)
        If record("username") <> mUserName OrElse record("password") <> mPassword Then
            Throw New UnauthorizedAccessException("Invalid username or password")
        End If
        Select Case operation.Name.LocalName
            Case "sendCustomer"
                Customers(record("externalId")) = record
            Case "sendInvoice"
                If Not Customers.ContainsKey(record("customerExternalId")) Then
                    Throw New ArgumentException("Unknown customer " & record("customerExternalId") & " of invoice " & record("externalId"))
                End If
                Invoices.Add(record)
            Case "sendTransaction"
                Transactions.Add(record)
            Case Else
                Throw New NotSupportedException("Unknown operation " & operation.Name.LocalName)
        End Select
        Console.WriteLine(operation.Name.LocalName & ": " & String.Join(", ", record.Where(Function(field) field.Key <> "password").Select(Function(field) field.Key & "=" & field.Value)))
        Return New XElement(Importer + "return", "true")
    End Function
End Class
