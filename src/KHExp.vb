Option Compare Text

Imports Mellaria.GARVEREN.GARVERENPluginNET
Imports Mellaria.GARVEREN.GARVERENTypeLibNET
Imports Mellaria.GARVEREN.GARVERENParamsTypeLib
Imports Mellaria.GARVEREN.VB6Helper
Imports Mellaria.GARVEREN.ServFunctions
Imports Mellaria.GARVEREN.GARVERENCrypto
Imports Mellaria.GARVEREN.UIStrings
Imports Mellaria.GARVEREN.PriveRia.wsKrediidiHaldusImporter

Public Class KHExp : Implements Mellaria.GARVEREN.GARVERENPluginNET.ISAFImportExportNET
    ''' <summary>
    ''' ExportData calls Notify on this before the loop without checking for Nothing, so the host
    ''' must assign Callback before exporting. Only the final reporting block checks it.
    ''' </summary>
    Private mCallback As ISAFCallback
    Private mProperties As ISAFParams
    Private mGARVERENConnect As GARVERENTypeLibNET.ISAFConnect
    Private mGARVERENObj As ISAFObject
    Private mInvoicesNumber As Integer
    Private mInvoicesTotal As Decimal
    Private mRowCount As Integer
    ''' <summary>
    ''' Collects the text of failed sends, each one prefixed by a line break. If it is not empty
    ''' after the loop, the final report takes the error branch.
    ''' </summary>
    Private mErrText As String

#Region "XML I/O stuff"

    ''' <summary>
    ''' Creates the parameter bag that Properties exposes and sets its NoFileDialog entry to True
    ''' before any caller can read it.
    ''' </summary>
    Private Sub Class_Initialize_Renamed()
        mProperties = VB6Helper.VB6Helper.CreateParams()

        GARVERENServFunctions.ParamsValue(mProperties, "NoFileDialog") = True

    End Sub

    ''' <summary>
    ''' Runs the initializer so that Properties already holds the bag with NoFileDialog set as soon
    ''' as the object exists.
    ''' </summary>
    Sub New()
        MyBase.New()
        Class_Initialize_Renamed()
    End Sub

    Private Sub Class_Terminate_Renamed()
        mProperties = Nothing
    End Sub

    ''' <summary>
    ''' Ignores both the object and the selection and returns True in every case.
    ''' </summary>
    Private Function SetOptions(ByVal GARVERENObject As ISAFObject, ByVal Selection As Object) As Boolean _
     Implements ISAFImportExportNET.SetOptions
        SetOptions = True
    End Function


    Private WriteOnly Property Callback() As ISAFCallback _
        Implements ISAFImportExportNET.Callback
        Set(ByVal Value As ISAFCallback)
            mCallback = Value
        End Set
    End Property

    Private Property Properties() As ISAFParams _
        Implements ISAFImportExportNET.Properties
        Get
            Properties = mProperties
        End Get
        Set(ByVal Value As ISAFParams)
            mProperties = Value
        End Set
    End Property

    Public Function ImportData(ByVal GARVERENConnect As ISAFConnect, ByVal FileName As String) As Object _
        Implements ISAFImportExportNET.ImportData
    End Function

    ''' <summary>
    ''' Walks the rows of the VPIMadeOutDoc field object and sends each row's invoice through one
    ''' clsSOAP client. Before the invoice, it sends the row's company as a customer, once per
    ''' company code. Credentials come from per-user options and are prompted for when they are
    ''' missing or rejected. They are written back encrypted only after the loop ends normally. The
    ''' outcome is reported through mCallback and the log, and the function's result is never
    ''' assigned.
    ''' </summary>
    Private Function ExportData(GARVERENObject As ISAFObject, ByVal Selection As Object, ByVal FileName As String) As Object _
        Implements ISAFImportExportNET.ExportData

        ' Nothing assigns res, so it stays False and the success branch always shows the OK
        ' message.
        Dim res As Boolean

        Dim KHcust As wsKrediidiHaldusImporter.WsdlImporterCustomerType
        Dim KHinv As wsKrediidiHaldusImporter.WsdlImporterInvoiceType
        ' Holds the company codes whose customer send succeeded, compared case-insensitively (see
        ' its construction), so rows sharing a company send that customer only once.
        Dim SentContractors As HashSet(Of String)

        ' Keeps the first row from adding a progress step, because one step is already taken just
        ' before the loop.
        Dim fgFirstRow As Boolean
        Dim fgSent As Boolean
        Dim currencyId As Integer
        ' When True, the loop prompts for credentials before sending. It starts True if the stored
        ' user name or password is empty, and it is set again whenever a reply mentions Password
        ' or Username.
        Dim fgNewLogin As Boolean

        Dim loginParams As ISAFParams
        Dim cont As ISAFObject
        Dim bank As ISAFObject
        Dim sDES56 As DES56

        Dim UserName As String
        Dim sPwd As String
        Dim errDescription As String
        Dim URL As String
        Dim HomeURL As String
        Dim Soap As clsSOAP

        ' Any runtime error jumps to errorhandler, skipping the remaining rows and the credential
        ' save. Its description is then reported together with mErrText.
        On Error GoTo errorhandler

        mGARVERENConnect = GARVERENObject.GARVERENConnect

        mGARVERENObj = GARVERENObject.Field("VPIMadeOutDoc")

        URL = mGARVERENConnect.GetUserOption(0, "Export", "KrediidihaldusURL", "https://www.krediidihaldus.ee/importer/wsdl.php", False)

        HomeURL = "https://www.krediidihaldus.ee/importer/"

        'Kasutaja lugemine
        UserName = CStr(mGARVERENConnect.GetUserOption(mGARVERENConnect.UserID, "Krediidihaldus", "UserName", "", False))

        ' The stored password is encrypted, and it is decrypted only when non-empty, so an empty
        ' option stays empty and forces the login prompt.
        sPwd = CStr(mGARVERENConnect.GetUserOption(mGARVERENConnect.UserID, "Krediidihaldus", "Password", "", False))

        If sPwd <> "" Then
            sDES56 = New DES56("KEY_HERE")
            sPwd = sDES56.Decrypt(sPwd)
        End If
        If UserName = "" Or sPwd = "" Then
            fgNewLogin = True
        End If

        SentContractors = New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)

        Globals_Renamed.mLogFileName = System.Environment.GetFolderPath(System.Environment.SpecialFolder.MyDocuments) & "\" & _
            "KrediidihaldusExp.log"

        mGARVERENObj.FirstRec()
        fgFirstRow = True
        ' The total is the row count plus one, and one step is taken immediately. Example: with 3
        ' rows the total is 4, one step is taken here, and rows 2 and 3 take one step each.
        mCallback.Notify(1, enuGARVERENNotifies.GARVERENNotifySetTotal, "", mGARVERENObj.Count + 1)
        mCallback.Notify(1, enuGARVERENNotifies.GARVERENNotifyInc, "", Nothing)

        Do While Not (mGARVERENObj.EOF)
            fgSent = False

            ' The SOAP client is created on the first pass and then reused for every later row.
            If Soap Is Nothing Then
                Soap = New clsSOAP
                Soap.URL = URL
                Soap.NS = HomeURL
            End If

            ' When Notify returns False, control leaves through errorText, which skips both the
            ' credential save and the final report.
            If Not fgNewLogin And Not fgFirstRow Then  'Krediidihaldus' login info exists
                If Not mCallback.Notify(1, enuGARVERENNotifies.GARVERENNotifyInc, "", Nothing) Then
                    GoTo errorText
                End If
            End If

' Target of the GoTo after an authentication failure. The same row is retried with new credentials
' without advancing the record. After a rejected invoice, the customer is already in
' SentContractors, so only the invoice is resent.
LoginsendIfReq:
            If fgNewLogin Then 'try login info
                ' The bag is created once and refilled from the current values, so a repeated
                ' prompt shows what was entered last.
                If loginParams Is Nothing Then
                    loginParams = mGARVERENConnect.Parent.newISAFParams()
                End If
                GARVERENServFunctions.ParamsValue(loginParams, "GARVERENUser") = UserName
                GARVERENServFunctions.ParamsValue(loginParams, "password") = sPwd
                GARVERENServFunctions.ParamsValue(loginParams, "password", "password") = True

                ' A False result ends the export through errorText, so nothing is saved.
                If Not mCallback.InputBox(1, loginParams, GARVERENMsgBoxStyle.GARVERENMsgVBOKCancel, "") Then
                    GoTo errorText
                End If

                UserName = CStr(GARVERENServFunctions.ParamsValue(loginParams, "GARVERENUser"))
                sPwd = CStr(GARVERENServFunctions.ParamsValue(loginParams, "password"))

                fgNewLogin = False

            End If

            'send customer first
            If Not SentContractors.Contains(mGARVERENObj.Field("GRCompany.Code")) Then
                KHcust = New wsKrediidiHaldusImporter.WsdlImporterCustomerType
                With KHcust

                    .username = UserName
                    .password = sPwd
                    .name = mGARVERENObj.Field("GRCompany.Name")
                    .externalId = mGARVERENObj.Field("GRCompany.ID")
                    .code = mGARVERENObj.Field("GRCompany.Code")
                    .address = mGARVERENObj.Field("GRCompany.LocationAddr")
                    .phone = mGARVERENObj.Field("GRCompany.Phone")
                    .web = mGARVERENObj.Field("GRCompany.WWWAddr")
                    .email = mGARVERENObj.Field("GRCompany.e_mail")

                    ' Prefers the default contact and falls back to one flagged ShowInReport. The
                    ' value comes back as one string such as "First Last, 123". If neither query
                    ' finds a row, contactPerson stays unset.
                    cont = mGARVERENConnect.Parent.InitObject("select top 1 firstname+' '+surname+', '+phone as cont from grcompcontperson where idgrcompany=" & _
                     CLng(mGARVERENObj.Field("idgrcompany")) & " and isdefault=1", "", "", "", GARVERENTypeLibNET.GARVERENRecordSetType.GARVERENRecordForwardOnly)
                    If cont.EOF Then
                        cont = mGARVERENConnect.Parent.InitObject("select top 1 firstname+' '+surname+', '+phone as cont from grcompcontperson where idgrcompany=" & _
                         CLng(mGARVERENObj.Field("idgrcompany")) & " and ShowInReport=1", "", "", "", GARVERENTypeLibNET.GARVERENRecordSetType.GARVERENRecordForwardOnly)
                    End If

                    If Not cont.EOF Then
                        .contactPerson = cont.Field("cont")
                    End If
                    cont = Nothing

                    ' Same two-step lookup as the contact: the default account first, then one
                    ' flagged ShowInReport.
                    bank = mGARVERENConnect.Parent.InitObject("select top 1 bankaccno from grbankaccount where idgrcompany=" & _
                     CLng(mGARVERENObj.Field("idgrcompany")) & " and isdefault=1", "", "", "", GARVERENTypeLibNET.GARVERENRecordSetType.GARVERENRecordForwardOnly)

                    If bank.EOF Then
                        bank = mGARVERENConnect.Parent.InitObject("select top 1 bankaccno from grbankaccount where idgrcompany=" & _
                         CLng(mGARVERENObj.Field("idgrcompany")) & " and ShowInReport=1", "", "", "", GARVERENTypeLibNET.GARVERENRecordSetType.GARVERENRecordForwardOnly)
                    End If

                    If Not bank.EOF Then
                        .bankAccount = bank.Field("bankaccno")
                    End If
                    bank = Nothing

                    .referenceNo = mGARVERENObj.Field("GRCompany.Referenceno")

                End With

                ' On failure, mResult holds the reply text. A case-insensitive hit on Password or
                ' Username counts as a login failure and re-prompts for this row. Any other
                ' failure is recorded, the code is not added, and a later row of the same company
                ' tries the customer again.
                If Not Soap.SendData(eSendData.eCustomer, KHcust, Nothing) Then

                    If InStr(Soap.mResult, "Password", CompareMethod.Text) > 0 Or InStr(Soap.mResult, "Username", _
                    CompareMethod.Text) > 0 Then

                        mCallback.MsgBox(1, UIStrings.SStr(UIStrings.garverenStrings.str_ErrLoginPassword), GARVERENMsgBoxStyle.GARVERENMsgVBExclamation, "", "", 0)
                        fgNewLogin = True
                        GoTo LoginsendIfReq
                    Else
                        mErrText = mErrText & vbCrLf & UIStrings.SStr(UIStrings.garverenStrings.str_ErrSOAPSendFailed) & _
                         vbCrLf & Soap.mResult
                    End If
                Else
                    SentContractors.Add(mGARVERENObj.Field("GRCompany.Code"))
                    fgSent = True
                End If

            End If

            ' The invoice is sent for every row, even when this row's customer send just failed.
            KHinv = New wsKrediidiHaldusImporter.WsdlImporterInvoiceType


            With KHinv

                .username = UserName
                .password = sPwd

                .customerExternalId = mGARVERENObj.Field("GRCompany.ID")

                .externalId = mGARVERENObj.Field("GDocument.ID")
                .invoiceNo = mGARVERENObj.Field("GDocument.SourceDocno")
                .referenceNo = mGARVERENObj.Field("GDocument.referenceno")
                .totalSum = mGARVERENObj.Field("Amount")


                ' Under Option Compare Text this match ignores case, so "eur" also gives 1. Any
                ' code not listed falls back to 1, the same value as EUR.
                Select Case CStr(mGARVERENObj.Field("gdocument.grcurrency.code"))
                    Case "EUR"
                        currencyId = 1
                    Case "EEK"
                        currencyId = 2
                    Case "LVL"
                        currencyId = 3
                    Case "LTL"
                        currencyId = 4
                    Case "USD"
                        currencyId = 5
                    Case "SEK"
                        currencyId = 6
                    Case "RUB"
                        currencyId = 7
                    Case "GBP"
                        currencyId = 8
                    Case Else
                        currencyId = 1
                End Select

                .currencyId = currencyId
                .issued = CDate(mGARVERENObj.Field("DocDate"))
                .deadline = mGARVERENObj.Field("PromptDate")
                .balance = mGARVERENObj.Field("DueAmount")
                .penalty = mGARVERENObj.Field("PAmount")
                .balanceWithPenalty = mGARVERENObj.Field("DueTotalAmount")

            End With

            ' Uses the same rule as the customer send: an authentication reply retries the row
            ' after a new prompt, and any other failure is recorded and the loop moves on.
            If Not Soap.SendData(eSendData.eInvoice, Nothing, KHinv) Then

                If InStr(Soap.mResult, "Password", CompareMethod.Text) > 0 Or InStr(Soap.mResult, "Username", _
                CompareMethod.Text) > 0 Then

                    mCallback.MsgBox(1, UIStrings.SStr(UIStrings.garverenStrings.str_ErrLoginPassword), GARVERENMsgBoxStyle.GARVERENMsgVBExclamation, "", "", 0)
                    fgNewLogin = True
                    GoTo LoginsendIfReq
                Else
                    mErrText = mErrText & vbCrLf & UIStrings.SStr(UIStrings.garverenStrings.str_ErrSOAPSendFailed) & _
                     vbCrLf & Soap.mResult
                End If
            Else
                fgSent = True
            End If
            ' Clearing fgFirstRow lets every later row take its own progress step.
            mGARVERENObj.NextRec()
            fgFirstRow = False
        Loop

        sDES56 = Nothing
        loginParams = Nothing

        If sDES56 Is Nothing Then
            sDES56 = New DES56("KEY_HERE")
        End If

        ' Encrypts the password actually used, which may have just been typed, before it is
        ' stored.
        sPwd = sDES56.Encrypt(sPwd)

        mGARVERENConnect.SetUserOption(mGARVERENConnect.UserID, "Krediidihaldus", "UserName", UserName, True)
        mGARVERENConnect.SetUserOption(mGARVERENConnect.UserID, "Krediidihaldus", "Password", sPwd, True)

' Reached both by falling through after a normal loop and by the On Error jump. On fall-through
' Err.Description is empty, so mErrText alone decides which branch runs.
errorhandler:
        errDescription = Err.Description

        On Error Resume Next

        If mErrText = "" And errDescription = "" Then
            If Not mCallback Is Nothing Then
                mCallback.Notify(124, enuGARVERENNotifies.GARVERENNotifySetText, "", Nothing)

                If Not res Then
                    mCallback.MsgBox(124, UIStrings.SStr(UIStrings.garverenStrings.str_ExportOK), _
                     GARVERENMsgBoxStyle.GARVERENMsgVBOKOnly, "", "", 0)
                End If
            End If
        Else
            ' These three replacements normalize line breaks. CRLF becomes a marker character, a
            ' lone LF becomes CRLF, and the marker goes back to CRLF. Example: "a CRLF b LF c"
            ' ends as "a CRLF b CRLF c". Without the marker step, existing CRLF pairs would gain
            ' an extra CR.
            mErrText = Replace(mErrText, vbCrLf, Chr(255), , , vbTextCompare)
            mErrText = Replace(mErrText, vbLf, vbCrLf, , , vbTextCompare)
            mErrText = Replace(mErrText, Chr(255), vbCrLf, , , vbTextCompare)

            If Not mCallback Is Nothing Then
                mCallback.Notify(124, enuGARVERENNotifies.GARVERENNotifySetText, " ", Nothing)
                mCallback.MsgBox(124, mErrText + vbCrLf + errDescription, GARVERENMsgBoxStyle.GARVERENMsgVBExclamation, "", "", 0)
                WriteLog(mErrText & If(errDescription = "", "", vbCrLf & errDescription), False)
            End If
        End If

' Common exit for the normal path, errors and cancellation. It clears the error state and releases
' the record object and the SOAP client.
errorText:
        On Error Resume Next

        Err.Clear()


        mGARVERENObj = Nothing
        Soap = Nothing

    End Function

    Public ReadOnly Property ImportFileMask() As String _
        Implements ISAFImportExportNET.ImportFileMask
        Get
            ImportFileMask = ""
        End Get
    End Property

#End Region

    Public Property IsNETPlugin As Boolean _
        Implements ISAFImportExportNET.IsNETPlugin
    Public Property Mode As String _
        Implements ISAFImportExportNET.Mode
End Class
