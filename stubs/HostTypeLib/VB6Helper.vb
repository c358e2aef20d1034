' Stand-in for the host's VB6Helper library: the params class, and VB6's Format for dates.
Imports Mellaria.GARVEREN.GARVERENParamsTypeLib

Namespace VB6Helper
    Public NotInheritable Class VB6Helper
        Public Shared Function CreateParams() As ISAFParams
            Return New SAFParams
        End Function

        ''' <summary>
        ''' VB6's date tokens in any case: yyyy or yy, mm or m (the month, but the minutes right after an hour
        ''' token), nn, dd, hh, ss; a doubled token pads to two digits. Anything else is copied as it is.
        ''' </summary>
        Public Shared Function Vb6Format(Value As Date, Format As String) As String
            Dim result As New System.Text.StringBuilder
            Dim afterHour As Boolean = False
            Dim i As Integer = 0
            Do While i < Format.Length
                Dim token As Char = Char.ToLowerInvariant(Format(i))
                Dim length As Integer = 1
                Do While i + length < Format.Length AndAlso Char.ToLowerInvariant(Format(i + length)) = token
                    length += 1
                Loop
                Dim part As Integer = -1
                Select Case token
                    Case "y"c : part = If(length >= 4, Value.Year, Value.Year Mod 100)
                    Case "m"c : part = If(afterHour, Value.Minute, Value.Month)
                    Case "n"c : part = Value.Minute
                    Case "d"c : part = Value.Day
                    Case "h"c : part = Value.Hour
                    Case "s"c : part = Value.Second
                    Case Else : result.Append(Format, i, length)
                End Select
                If part >= 0 Then
                    result.Append(part.ToString(New String("0"c, Math.Min(length, 4))))
                    afterHour = (token = "h"c)
                End If
                i += length
            Loop
            Return result.ToString()
        End Function
    End Class
End Namespace
