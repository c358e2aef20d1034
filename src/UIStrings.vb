' Keeps a table of interface texts, one row per string ID and one column per language, and returns
' texts with parameters filled in. LoadGARVERENStrings must run first. It sizes the table and
' fills it through Map_Str, which copies the English text into any language slot left empty. SStr
' then reads the slot for gGARVERENLanguage, falls back to English, and splices its Params into
' the text at each %s.
Option Compare Text
Imports Mellaria.GARVEREN.GARVERENTypeLibNET
Friend Module UIStrings
    ''' <summary>
    ''' str_First and str_Last only mark the ends of the valid range. SStr returns an empty string
    ''' for either of them and for any value outside them.
    ''' </summary>
    Enum garverenStrings
        str_First = 0
        str_ExportOK
        str_Date
        str_ErrDataError
        str_ExpDataError
        str_AppDataNotExist
        str_ErrSOAPSendFailed
        str_ErrSOAPRSendFailed
        str_SOAPSendSuccess
        str_SOAPRSendSuccess
        str_ErrLoginPassword
        str_Last
    End Enum
    ''' <summary>
    ''' Stays Nothing until LoadGARVERENStrings runs, so a call to SStr before that fails when it
    ''' indexes the array.
    ''' </summary>
    Private strArray(,) As String
    Public gGARVERENLanguage As GARVERENLanguageEnum
    Public Sub LoadGARVERENStrings()
        'initalize GARVEREN strings
        ReDim strArray(garverenStrings.str_Last, GARVERENLanguageEnum.language_ru)
        Map_Str(garverenStrings.str_ExportOK, "Data successfully sent", "Andmete saatmine õnnestus")
        Map_Str(garverenStrings.str_Date, "Date", "Kuupäev")
        Map_Str(garverenStrings.str_ExpDataError, "Data export error: ", "Viga andmete ekspordil: ")
        Map_Str(garverenStrings.str_ErrSOAPSendFailed, "Sending data to Krediidihaldus failed", "Arvete saatmine Krediidihaldusesse ebaõnnestus")
        Map_Str(garverenStrings.str_ErrSOAPRSendFailed, "Sending registers to Krediidihaldus failed", "Firma andmete saatmine Krediidihaldusesse ebaõnnestus")
        Map_Str(garverenStrings.str_SOAPSendSuccess, "Invoices successfully sent to Krediidihaldus", "Arved edukalt saadetud Krediidihaldusesse")
        Map_Str(garverenStrings.str_SOAPRSendSuccess, "Registers successfully sent to Krediidihaldus", "Registrid edukalt saadetud Krediidihaldusesse")
        Map_Str(garverenStrings.str_ErrLoginPassword, "Invalid username or password", "Vale kasutajanimi või parool")
    End Sub
    Public Function SStr(ByVal sID As garverenStrings, ByVal ParamArray Params As Object()) As String
        Dim Offset, MaxOffset As Integer
        SStr = ""
        If (sID > garverenStrings.str_First And sID < garverenStrings.str_Last) Then
            If gGARVERENLanguage >= GARVERENLanguageEnum.language_en And _
gGARVERENLanguage <= GARVERENLanguageEnum.language_ru Then SStr = strArray(sID, gGARVERENLanguage)
            ' Also covers a gGARVERENLanguage value outside the table's columns, where SStr is
            ' still empty at this point.
            If (Len(SStr) = 0) Then SStr = strArray(sID, GARVERENLanguageEnum.language_en)
            If UBound(Params) >= 0 Then
                ' Text comparison makes %S a placeholder as well.
                Dim sParts() As String = Split(SStr, "%s", , CompareMethod.Text)
                SStr = ""
                MaxOffset = UBound(Params)
                ' Looping to the larger bound keeps both leftover text parts and leftover
                ' parameters. For example, "Data export error: " with the parameter "timeout"
                ' splits into one part, so the result is "Data export error: timeout". "a%sb%sc"
                ' with one parameter gives "a", the parameter, then "bc".
                If UBound(sParts) > MaxOffset Then MaxOffset = UBound(sParts)
                For Offset = 0 To MaxOffset
                    If (Offset <= UBound(sParts)) Then SStr = SStr & sParts(Offset)
                    If (Offset <= UBound(Params)) Then SStr = SStr & CStr(Params(Offset))
                Next
            End If
        Else
            SStr = ""
        End If
    End Function
    Private Sub Map_Str(ByRef sID As garverenStrings, ByRef s_Eng As String, ByRef s_Est As String, Optional ByRef s_Rus As String = "")
        strArray(sID, GARVERENLanguageEnum.language_en) = s_Eng
        ' An empty translation stores the English text instead, so the language column falls back
        ' to English for each mapped ID. Every current call omits s_Rus, so the Russian column
        ' holds English throughout.
        strArray(sID, GARVERENLanguageEnum.language_ee) = If(Len(s_Est) > 0, s_Est, s_Eng)
        strArray(sID, GARVERENLanguageEnum.language_ru) = If(Len(s_Rus) > 0, s_Rus, s_Eng)
    End Sub
End Module
