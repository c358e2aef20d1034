Imports System.ServiceModel
Imports Mellaria.GARVEREN.PriveRia
Imports Mellaria.GARVEREN.PriveRia.wsKrediidiHaldusImporter
Imports Xunit

''' <summary>clsSOAP and the proxy against the stand-in service on https://localhost:8443 (stubs/make-cert.sh).</summary>
Public Class SoapTests
    Implements IDisposable
    ''' <summary>
    ''' Listens on port 8443 with the credentials "demo" and "secret", which every valid request in
    ''' this class carries; what the service accepts is kept in Customers, Invoices and Transactions
    ''' for the asserts.
    ''' </summary>
    Private ReadOnly mService As New ImporterService.ImporterService(8443, "demo", "secret")
    Private ReadOnly mSoap As New clsSOAP With {.URL = "https://localhost:8443/importer/wsdl.php"}

    ''' <summary>
    ''' xUnit builds a new instance for each test, so each test gets its own service object, started
    ''' here and stopped in Dispose.
    ''' </summary>
    Public Sub New()
        mService.Start()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        mService.Stop()
    End Sub

    ''' <summary>
    ''' externalId "7" is the id that Invoice("7") refers back to.
    ''' </summary>
    Private Shared Function Customer(password As String) As WsdlImporterCustomerType
        Return New WsdlImporterCustomerType With {.username = "demo", .password = password, .externalId = "7", .name = "Tamm & Poeg OU", .code = "TP1"}
    End Function

    Private Shared Function Invoice(customerId As String) As WsdlImporterInvoiceType
        Return New WsdlImporterInvoiceType With {.username = "demo", .password = "secret", .customerExternalId = customerId, .externalId = "70",
            .invoiceNo = "A-70", .totalSum = 12.5D, .currencyId = 8, .issued = #11/2/2026#, .deadline = #11/16/2026#}
    End Function

    <Fact>
    Public Sub SendsACustomerAndThenItsInvoice()
        ' SendData returns True on success and leaves the service's reply text in mResult; the
        ' unused customer or invoice argument is Nothing.
        Assert.True(mSoap.SendData(eSendData.eCustomer, Customer("secret"), Nothing))
        Assert.Equal("OK", mSoap.mResult)
        ' The customer must be sent first, because the service refuses an invoice for an unknown
        ' customer.
        Assert.True(mSoap.SendData(eSendData.eInvoice, Nothing, Invoice("7")))
        Assert.Equal("OK", mSoap.mResult)

        Assert.Equal("Tamm & Poeg OU", mService.Customers("7")("name"))
        Dim sent As Dictionary(Of String, String) = Assert.Single(mService.Invoices)
        ' The service records every field as text, so 12.5D arrives as "12.5".
        Assert.Equal({"7", "A-70", "12.5", "8"}, {sent("customerExternalId"), sent("invoiceNo"), sent("totalSum"), sent("currencyId")})
        ' VB date literals are month/day/year; only the year-month-day prefix is compared, since a
        ' time part may follow it.
        Assert.StartsWith("2026-11-16", sent("deadline"))
    End Sub

    <Fact>
    Public Sub RefusalsComeBackAsFalseWithTheServicesText()
        Assert.False(mSoap.SendData(eSendData.eCustomer, Customer("wrong"), Nothing))
        Assert.Contains("Invalid username or password", mSoap.mResult)
        Assert.False(mSoap.SendData(eSendData.eInvoice, Nothing, Invoice("8")))
        Assert.Contains("Unknown customer 8", mSoap.mResult)
        ' Refused requests leave nothing recorded.
        Assert.Empty(mService.Customers)
        Assert.Empty(mService.Invoices)
    End Sub

    <Fact>
    Public Sub ProxySendsATransaction()
        ' Transport mode makes the binding use HTTPS, matching the https URL.
        Dim client As New ImporterSoapClient(New BasicHttpBinding(BasicHttpSecurityMode.Transport), New EndpointAddress(mSoap.URL))
        client.__construct()
        Assert.True(client.sendTransaction(New WsdlImporterTransactionType With {.username = "demo", .password = "secret", .invoiceExternalId = "70", .externalId = "700", .totalSum = 5D, .[date] = #11/20/2026#}))
        client.Close()
        Assert.StartsWith("2026-11-20", Assert.Single(mService.Transactions)("date"))
    End Sub
End Class
