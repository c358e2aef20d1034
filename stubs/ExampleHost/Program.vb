' The example host: stands in for the ERP, which loads the plug-in, finds its export type for the register of
' invoices made out, creates it and runs the export on the invoices of invoices.xml.
' Usage: ExampleHost [eng|est|rus]; the user's options are kept in settings.txt beside it.
Imports System.IO
Imports Mellaria.GARVEREN.GARVERENPluginNET
Imports Mellaria.GARVEREN.GARVERENTypeLibNET
Imports Mellaria.GARVEREN.PriveRia

Public Module Program
    Public Sub Main(args As String())
        Dim folder As String = AppDomain.CurrentDomain.BaseDirectory
        Run(Path.Combine(folder, "invoices.xml"), Path.Combine(folder, "settings.txt"), If(args.Length > 0, args(0), "eng"), Console.In, Console.Out)
    End Sub

    ''' <summary>Runs the export as the host does, with the console's part played by input and output.</summary>
    Public Sub Run(dataFile As String, settingsFile As String, language As String, input As TextReader, output As TextWriter)
        Dim data As New DataSet
        data.ReadXml(dataFile)
        Dim connect As New HostConnect(settingsFile, data)
        Dim document As New HostRecordSet(connect, {})

        Dim host As ISAFPluginNET = New DefaultPlugin
        Dim info As IPluginTypeInfoNET = host.PluginTypes().First(Function(t) t.PluginType = GARVERENPluginTypeEnum.PTExport AndAlso t.SupportedGARVERENTypes.Contains("VPInvoicesMadeOut"))
        Dim plugin As ISAFImportExportNET = host.CreatePlugin(info.ClassName.Substring(info.ClassName.LastIndexOf("."c) + 1),
            CType([Enum].Parse(GetType(GARVERENLanguageEnum), "SAF" & language, True), GARVERENLanguageEnum))
        plugin.Callback = New ConsoleCallback(input, output)
        If plugin.SetOptions(document, Nothing) Then plugin.ExportData(document, Nothing, "")
    End Sub
End Module
