' Stand-in for the host's GARVERENCrypto library: DES keyed from the key text, as Base64 text.
Imports System.Security.Cryptography
Imports System.Text

Namespace GARVERENCrypto
    Public Class DES56
        Private ReadOnly mKey(7) As Byte

        ''' <summary>The key is the first eight bytes of the key text, padded with zeros.</summary>
        Public Sub New(Key As String)
            Dim bytes As Byte() = Encoding.UTF8.GetBytes(Key)
            Array.Copy(bytes, mKey, Math.Min(bytes.Length, mKey.Length))
        End Sub

        Public Function Encrypt(Text As String) As String
            Using des As DES = CreateDES()
                Return Convert.ToBase64String(Transform(des.CreateEncryptor(), Encoding.UTF8.GetBytes(Text)))
            End Using
        End Function

        Public Function Decrypt(Text As String) As String
            Using des As DES = CreateDES()
                Return Encoding.UTF8.GetString(Transform(des.CreateDecryptor(), Convert.FromBase64String(Text)))
            End Using
        End Function

        Private Function CreateDES() As DES
            Dim des As DES = DES.Create()
            des.Key = mKey
            des.IV = mKey
            Return des
        End Function

        Private Shared Function Transform(transformer As ICryptoTransform, data As Byte()) As Byte()
            Using transformer
                Return transformer.TransformFinalBlock(data, 0, data.Length)
            End Using
        End Function
    End Class
End Namespace
