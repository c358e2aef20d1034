' Sends one customer or invoice record to a SOAP service at URL and stores the outcome in mResult.
' SendData builds a transport-secured client for each call and picks the operation from DataType.
' It then closes the channel, or aborts it if an error was raised, and returns True only when the
' service call itself returned True.
Option Explicit On
Option Strict On
Option Infer Off
Imports Mellaria.GARVEREN.GARVERENTypeLibNET
Imports Mellaria.GARVEREN.PriveRia.wsKrediidiHaldusImporter
Imports System.Net.Mail
Imports Mellaria.GARVEREN.PriveRia.Globals_Renamed
Class clsSOAP
    Public URL As String
    Public NS As String
    Public Since As String
    ''' <summary>
    ''' Holds "OK" after a successful send, otherwise the error text from the last attempt.
    ''' </summary>
    Public mResult As String
    Dim bLastDocument As Boolean
    Dim mLastTS As String

    Public Function SendData(ByRef DataType As eSendData, customerData As WsdlImporterCustomerType, invoiceData As WsdlImporterInvoiceType) As Boolean
        Dim bRet As Boolean
        On Error GoTo PROC_ERR

        ' BasicHttpSecurityMode.Transport expects an https address in URL.
        Dim svc As New ImporterSoapClient(New System.ServiceModel.BasicHttpBinding(System.ServiceModel.BasicHttpSecurityMode.Transport), New System.ServiceModel.EndpointAddress(URL))

        svc.Endpoint.Address = New System.ServiceModel.EndpointAddress(URL)
        ' From here on, errors stay in Err instead of jumping to PROC_ERR, so the following lines
        ' can inspect them.
        On Error Resume Next
        If DataType = eSendData.eCustomer Then
            bRet = svc.sendCustomer(customerData)
        ElseIf DataType = eSendData.eInvoice Then
            bRet = svc.sendInvoice(invoiceData)
        End If

        ' A channel that has faulted cannot be closed cleanly, so it is aborted instead.
        If Err.Number = 0 Then svc.Close() Else svc.Abort()

        ' Also covers a DataType outside both members, where bRet stays False.
        If bRet = False Then
            mResult = Err.Description
            SendData = False
        Else
            SendData = True
            mResult = "OK"
        End If
        Exit Function

' Reached only for errors raised while building the client, before Resume Next takes over.
PROC_ERR:
        Dim mErr As String
        mErr = Err.Description
        On Error Resume Next
        Err.Clear()
        mResult = mErr
        SendData = False
    End Function
End Class
