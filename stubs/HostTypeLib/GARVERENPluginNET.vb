' Stand-in for the host's GARVERENPluginNET type library: the contract between the host and its plug-ins.
Imports Mellaria.GARVEREN.GARVERENParamsTypeLib
Imports Mellaria.GARVEREN.GARVERENTypeLibNET

Namespace GARVERENPluginNET
    ''' <summary>
    ''' Declares the host and plug-in contract without behaviour: an assembly lists type
    ''' descriptions and creates plug-ins by name and language. PluginTypeInfoNET only holds
    ''' description properties, and the enum has just PTExport.
    ''' </summary>
    Public Enum GARVERENPluginTypeEnum
        PTExport = 1
    End Enum

    ''' <summary>What the host asks of a plug-in assembly: the types it offers, and an instance of one.</summary>
    Public Interface ISAFPluginNET
        Function CreatePlugin(Name As String, Optional Language As GARVERENLanguageEnum = GARVERENLanguageEnum.SAFeng) As ISAFImportExportNET
        Function PluginTypes() As HashSet(Of IPluginTypeInfoNET)
    End Interface

    Public Interface ISAFImportExportNET
        WriteOnly Property Callback As ISAFCallback
        Property Properties As ISAFParams
        Property IsNETPlugin As Boolean
        Property Mode As String
        ReadOnly Property ImportFileMask As String
        Function SetOptions(GARVERENObject As ISAFObject, Selection As Object) As Boolean
        Function ImportData(GARVERENConnect As ISAFConnect, FileName As String) As Object
        Function ExportData(GARVERENObject As ISAFObject, Selection As Object, FileName As String) As Object
    End Interface

    Public Interface IPluginTypeInfoNET
        Property ClassName As String
        Property ClassToReplace As String
        Property PluginType As GARVERENPluginTypeEnum
        Property SupportedGARVERENTypes As HashSet(Of String)
        Property Description As Dictionary(Of GARVERENLanguageEnum, String)
    End Interface

    Public Class PluginTypeInfoNET
        Implements IPluginTypeInfoNET
        Public Property ClassName As String Implements IPluginTypeInfoNET.ClassName
        Public Property ClassToReplace As String Implements IPluginTypeInfoNET.ClassToReplace
        Public Property PluginType As GARVERENPluginTypeEnum Implements IPluginTypeInfoNET.PluginType
        Public Property SupportedGARVERENTypes As HashSet(Of String) Implements IPluginTypeInfoNET.SupportedGARVERENTypes
        Public Property Description As Dictionary(Of GARVERENLanguageEnum, String) Implements IPluginTypeInfoNET.Description
    End Class
End Namespace
