' The example host's callback, on the console: progress, messages and the input box.
Imports System.IO
Imports Mellaria.GARVEREN.GARVERENParamsTypeLib
Imports Mellaria.GARVEREN.GARVERENTypeLibNET

''' <summary>
''' Serves plug-in callbacks on text streams: Inc prints a count against the last SetTotal, MsgBox
''' prints only its text, and InputBox stores one read line per params name.
''' </summary>
Public Class ConsoleCallback
    Implements ISAFCallback
    Private ReadOnly mInput As TextReader
    Private ReadOnly mOutput As TextWriter
    Private mTotal As Integer
    Private mDone As Integer

    Public Sub New(input As TextReader, output As TextWriter)
        mInput = input
        mOutput = output
    End Sub

    Public Function Notify(ID As Integer, Notification As enuGARVERENNotifies, Text As String, Value As Object) As Boolean Implements ISAFCallback.Notify
        Select Case Notification
            Case enuGARVERENNotifies.GARVERENNotifySetTotal
                mTotal = CInt(Value)
                mDone = 0
            Case enuGARVERENNotifies.GARVERENNotifyInc
                mDone += 1
                mOutput.WriteLine("Progress: {0} of {1}", mDone, mTotal)
            Case enuGARVERENNotifies.GARVERENNotifySetText
                If Text.Trim() <> "" Then mOutput.WriteLine(Text)
        End Select
        Return True
    End Function

    Public Sub MsgBox(ID As Integer, Text As String, Style As GARVERENMsgBoxStyle, Title As String, HelpFile As String, HelpContext As Integer) Implements ISAFCallback.MsgBox
        mOutput.WriteLine(Text)
    End Sub

    ''' <summary>Asks for each entry in turn; an empty first entry (the user name) or the end of input cancels.</summary>
    Public Function InputBox(ID As Integer, Params As ISAFParams, Style As GARVERENMsgBoxStyle, Title As String) As Boolean Implements ISAFCallback.InputBox
        Dim names As List(Of String) = Params.Names.ToList()
        For Each name As String In names
            mOutput.Write(name & ": ")
            Dim answer As String = mInput.ReadLine()
            If answer Is Nothing OrElse (answer = "" AndAlso name = names(0)) Then Return False
            Params.Value(name) = answer
        Next
        Return True
    End Function
End Class
