' Holds shared settings and a simple daily log writer. mLogFileName must be assigned before
' WriteLog writes anything, and eSendData selects which service call clsSOAP.SendData makes.
Option Compare Text
Option Explicit On
Option Strict On
Option Infer Off

Imports System.Security.Cryptography.X509Certificates
Imports System.IO
Imports Mellaria.GARVEREN.VB6Helper.VB6Helper
Imports Mellaria.GARVEREN.GARVERENServFunctionsNET

Module Globals_Renamed
    Public Enum eSendData
        eCustomer = 0
        eInvoice = 1
    End Enum
    Friend mLogFileName As String

    Public Sub WriteLog(LogText As String, Optional ByRef DebugOnly As Boolean = False)
        On Error Resume Next
        ' An empty log name turns logging off.
        If mLogFileName = "" Then
            Exit Sub
        End If

        Dim mLogFile As String
        ' Every * in the name becomes today's date as yyyymmdd, which gives one file per day.
        mLogFile = Replace(mLogFileName, "*", Vb6Format(Today, "yyyymmdd"), 1)
        Err.Clear()
        ' Opens the file in append mode. Under Resume Next, a failure here silently skips the
        ' write.
        Dim objWriter As New System.IO.StreamWriter(mLogFile, True)

        ' Trailing CRLF pairs are removed so that WriteLine does not leave blank lines in the log.
        While Right(LogText, 2) = vbCrLf
            LogText = Left(LogText, Len(LogText) - 2)
        End While

        objWriter.WriteLine(My.Application.Info.AssemblyName & "[" & Vb6Format(Date.Now, "dd.mm HH:MM:SS") & "]" & LogText)
        objWriter.Close()
    End Sub
End Module
