Imports Mellaria.GARVEREN.GARVERENPluginNET
Imports Mellaria.GARVEREN.GARVERENTypeLibNET
Imports Mellaria.GARVEREN.PriveRia
Imports Mellaria.GARVEREN.ServFunctions
Imports Xunit

' The tests share the plug-in's global language and log file name, and the service's port.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Public Class PluginTests
    ''' <summary>
    ''' A new DefaultPlugin for each test, used only through the interface the host sees.
    ''' </summary>
    Private ReadOnly mHost As ISAFPluginNET = New DefaultPlugin

    <Fact>
    Public Sub HostReadsOneExportTypeForInvoicesMadeOut()
        ' Assert.Single fails unless exactly one plug-in type is offered, and returns that type.
        Dim info As IPluginTypeInfoNET = Assert.Single(mHost.PluginTypes())
        Assert.Equal("PriveRia.KHExp", info.ClassName)
        Assert.Equal("GARVERENKrediidiHaldusExp.KHExp", info.ClassToReplace)
        Assert.Equal(GARVERENPluginTypeEnum.PTExport, info.PluginType)
        Assert.Equal({"VPInvoicesMadeOut"}, info.SupportedGARVERENTypes)
        Assert.Equal("Saada andmed Krediidihaldusesse", info.Description(GARVERENLanguageEnum.SAFest))
        ' Descriptions are expected for all three languages, in the order eng, est, rus.
        Assert.Equal(New GARVERENLanguageEnum() {GARVERENLanguageEnum.SAFeng, GARVERENLanguageEnum.SAFest, GARVERENLanguageEnum.SAFrus}, info.Description.Keys.ToArray())
    End Sub

    <Fact>
    Public Sub CreatePluginMakesKHExpInAnyCaseAndSetsTheLanguage()
        ' A lower-case name still gives KHExp, so the name is matched in any case.
        Dim plugin As ISAFImportExportNET = mHost.CreatePlugin("khexp", GARVERENLanguageEnum.SAFest)
        Assert.IsType(Of KHExp)(plugin)
        Assert.Equal(True, GARVERENServFunctions.ParamsValue(plugin.Properties, "NoFileDialog"))
        Assert.True(plugin.SetOptions(Nothing, Nothing))
        ' UIStrings reads the language shared by the whole plug-in, which the CreatePlugin call
        ' above set to Estonian.
        Assert.Equal("Andmete saatmine õnnestus", UIStrings.SStr(UIStrings.garverenStrings.str_ExportOK))

        ' An unknown name gives Nothing, and the test then expects the English text even though
        ' SAFrus was asked for.
        Assert.Null(mHost.CreatePlugin("KHImp", GARVERENLanguageEnum.SAFrus))
        Assert.Equal("Data successfully sent", UIStrings.SStr(UIStrings.garverenStrings.str_ExportOK))
        ' The arguments X and Y are expected to appear together as XY after the text.
        Assert.Equal("Data export error: XY", UIStrings.SStr(UIStrings.garverenStrings.str_ExpDataError, "X", "Y"))
        ' str_Last gives an empty string.
        Assert.Equal("", UIStrings.SStr(UIStrings.garverenStrings.str_Last))
    End Sub

    <Fact>
    Public Sub WriteLogAppendsADatedLineAndIsOffWithoutAName()
        Dim folder As String = IO.Path.Combine(IO.Path.GetTempPath(), IO.Path.GetRandomFileName())
        IO.Directory.CreateDirectory(folder)
        ' The * in the name becomes today's date as yyyyMMdd, which is the file read below.
        Globals_Renamed.mLogFileName = IO.Path.Combine(folder, "exp*.log")
        ' The trailing line breaks do not become empty lines: two calls give exactly two lines.
        Globals_Renamed.WriteLog("first" & vbCrLf & vbCrLf)
        Globals_Renamed.WriteLog("second")
        Dim lines As String() = IO.File.ReadAllLines(IO.Path.Combine(folder, "exp" & Today.ToString("yyyyMMdd") & ".log"))
        Assert.Equal(2, lines.Length)
        ' Each line is expected to be a word, then the day, month and time in brackets, then the
        ' text.
        Assert.Matches("^\w+\[" & Today.ToString("dd\.MM") & " \d\d:\d\d:\d\d\]first$", lines(0))

        ' An empty name turns logging off, so nothing is written and the folder still holds one
        ' file.
        Globals_Renamed.mLogFileName = ""
        Globals_Renamed.WriteLog("third")
        Assert.Single(IO.Directory.GetFiles(folder))
        IO.Directory.Delete(folder, True)
    End Sub
End Class
