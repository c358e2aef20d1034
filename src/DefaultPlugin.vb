' Serves as the plugin entry point that a host uses to find and build the export class. The
' constructor loads the UI strings. CreatePlugin records the requested language and returns a new
' KHExp for the name "KHExp". PluginTypes describes that one export class, the class it stands in
' for and the data type it handles. The name matched in CreatePlugin and the ClassName reported by
' PluginTypes are separate literals, so renaming one means checking the other.
Option Compare Text
Option Explicit On
Option Strict Off
Option Infer Off

Imports Mellaria.GARVEREN.GARVERENPluginNET
Imports Mellaria.GARVEREN.GARVERENTypeLibNET
Imports Mellaria.GARVEREN.GARVERENServFunctionsNET

Public Class DefaultPlugin
    Implements ISAFPluginNET

    ''' <summary>
    ''' Called from the constructor, so the strings are loaded before CreatePlugin or PluginTypes
    ''' can run on this instance.
    ''' </summary>
    Private Sub Class_Initialize_Renamed()
        Call UIStrings.LoadGARVERENStrings()
    End Sub

    Public Sub New()
        MyBase.New()
        Class_Initialize_Renamed()
    End Sub

    Private Function CreatePlugin(ByVal Name As String, Optional ByVal Language As GARVERENLanguageEnum = GARVERENLanguageEnum.SAFeng) As ISAFImportExportNET Implements ISAFPluginNET.CreatePlugin
        Dim functionReturnValue As ISAFImportExportNET = Nothing
        ' The shared language is set before the name is checked, so it changes even when no plugin
        ' is returned.
        UIStrings.gGARVERENLanguage = Language
        ' Option Compare Text makes this match case-insensitive, and any other name returns
        ' Nothing.
        Select Case Name
            'Plugin for import and export
            Case "KHExp"
                functionReturnValue = New KHExp()
        End Select
        Return functionReturnValue
    End Function

    ''' <summary>
    ''' Builds a new set on every call, holding a single entry.
    ''' </summary>
    Private Function PluginTypes() As HashSet(Of IPluginTypeInfoNET) Implements ISAFPluginNET.PluginTypes
        Dim typeSet As New HashSet(Of IPluginTypeInfoNET)

        Dim pti As IPluginTypeInfoNET
        pti = New PluginTypeInfoNET

        With pti
            .ClassName = "PriveRia.KHExp"
            .ClassToReplace = "GARVERENKrediidiHaldusExp.KHExp"
            .PluginType = GARVERENPluginTypeEnum.PTExport
            .SupportedGARVERENTypes = New HashSet(Of String)
            .SupportedGARVERENTypes.Add("VPInvoicesMadeOut")
            .Description = New Dictionary(Of GARVERENLanguageEnum, String)
            .Description.Add(GARVERENLanguageEnum.SAFeng, "Send invoices to Krediidihaldus")
            .Description.Add(GARVERENLanguageEnum.SAFest, "Saada andmed Krediidihaldusesse")
            .Description.Add(GARVERENLanguageEnum.SAFrus, "Send invoices to Krediidihaldus")
        End With
        typeSet.Add(pti)
        pti = Nothing

        Return typeSet
    End Function
End Class
