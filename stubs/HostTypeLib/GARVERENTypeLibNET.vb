' Stand-in for the host's GARVERENTypeLibNET type library: languages, the connection, the data objects and the callback.
Imports Mellaria.GARVEREN.GARVERENParamsTypeLib

Namespace GARVERENTypeLibNET
    ''' <summary>SAF* and language_* are two names for the same three languages; language_ru is the highest.</summary>
    Public Enum GARVERENLanguageEnum
        SAFeng = 0
        SAFest = 1
        SAFrus = 2
        language_en = SAFeng
        language_ee = SAFest
        language_ru = SAFrus
    End Enum

    Public Enum enuGARVERENNotifies
        GARVERENNotifySetTotal
        GARVERENNotifyInc
        GARVERENNotifySetText
    End Enum

    ''' <summary>The values of Visual Basic's MsgBoxStyle.</summary>
    Public Enum GARVERENMsgBoxStyle
        GARVERENMsgVBOKOnly = 0
        GARVERENMsgVBOKCancel = 1
        GARVERENMsgVBExclamation = 48
    End Enum

    Public Enum GARVERENRecordSetType
        GARVERENRecordForwardOnly
    End Enum

    ''' <summary>The host's database connection and its user's options.</summary>
    Public Interface ISAFConnect
        ReadOnly Property UserID As Integer
        ''' <summary>The host's application object: newISAFParams() and InitObject(sql, ...).</summary>
        ReadOnly Property Parent As Object
        Function GetUserOption(UserID As Integer, Section As String, Key As String, DefaultValue As Object, Flag As Boolean) As Object
        Sub SetUserOption(UserID As Integer, Section As String, Key As String, Value As Object, Flag As Boolean)
    End Interface

    ''' <summary>A document or record set of the host: its fields, read at the current record.</summary>
    Public Interface ISAFObject
        ReadOnly Property GARVERENConnect As ISAFConnect
        ReadOnly Property Field(Name As String) As Object
        ReadOnly Property EOF As Boolean
        ReadOnly Property Count As Integer
        Sub FirstRec()
        Sub NextRec()
    End Interface

    ''' <summary>The host's window for a running plug-in: progress, messages and the input box.</summary>
    Public Interface ISAFCallback
        Function Notify(ID As Integer, Notification As enuGARVERENNotifies, Text As String, Value As Object) As Boolean
        Sub MsgBox(ID As Integer, Text As String, Style As GARVERENMsgBoxStyle, Title As String, HelpFile As String, HelpContext As Integer)
        ''' <summary>Asks for each entry of Params; False when the user cancels.</summary>
        Function InputBox(ID As Integer, Params As ISAFParams, Style As GARVERENMsgBoxStyle, Title As String) As Boolean
    End Interface
End Namespace
