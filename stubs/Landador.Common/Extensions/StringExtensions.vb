' Working replacement for the maker's Landador.Common library (string extensions), written from its callers.
Imports System.IO
Imports System.Runtime.CompilerServices
Imports System.Security.Cryptography
Imports System.Text

Namespace Extensions

    ''' <summary>String helpers; all accept Nothing.</summary>
    Public Module StringExtensions

        <Extension>
        Public Function FormatWith(s As String, ParamArray args() As Object) As String
            Return String.Format(If(s, String.Empty), args)
        End Function

        <Extension>
        Public Function IsEmptyOrWhiteSpace(s As String) As Boolean
            Return String.IsNullOrWhiteSpace(s)
        End Function

        <Extension>
        Public Function IsNotEmptyOrWhiteSpace(s As String) As Boolean
            Return Not String.IsNullOrWhiteSpace(s)
        End Function

        ''' <summary>Drops the first n characters.</summary>
        <Extension>
        Public Function RemoveLeft(s As String, n As Integer) As String
            If s Is Nothing Then Return Nothing
            Return If(n >= s.Length, String.Empty, s.Substring(Math.Max(n, 0)))
        End Function

        ''' <summary>Keeps letters and digits only.</summary>
        <Extension>
        Public Function RemoveAllSpecialCharacters(s As String) As String
            If s Is Nothing Then Return Nothing
            Return New String(s.Where(Function(c) Char.IsLetterOrDigit(c)).ToArray())
        End Function

        ''' <summary>AES-256 (key derived from the key string), random IV in front, Base64 text.</summary>
        <Extension>
        Public Function EncryptToString(plain As String, key As String) As String
            Using aes As Aes = CreateAes(key)
                aes.GenerateIV()
                Using ms As New MemoryStream()
                    ms.Write(aes.IV, 0, aes.IV.Length)
                    Using cs As New CryptoStream(ms, aes.CreateEncryptor(), CryptoStreamMode.Write)
                        Dim b As Byte() = Encoding.UTF8.GetBytes(If(plain, String.Empty))
                        cs.Write(b, 0, b.Length)
                    End Using
                    Return Convert.ToBase64String(ms.ToArray())
                End Using
            End Using
        End Function

        ''' <summary>Inverse of EncryptToString; throws on text that was not made with the same key.</summary>
        <Extension>
        Public Function DecryptFromString(cipher As String, key As String) As String
            If String.IsNullOrEmpty(cipher) Then Return String.Empty
            Dim data As Byte() = Convert.FromBase64String(cipher)
            Using aes As Aes = CreateAes(key)
                If data.Length < 32 Then Throw New CryptographicException("Invalid encrypted text.")
                aes.IV = data.Take(16).ToArray()
                Using dec As ICryptoTransform = aes.CreateDecryptor()
                    Return Encoding.UTF8.GetString(dec.TransformFinalBlock(data, 16, data.Length - 16))
                End Using
            End Using
        End Function

        Private Function CreateAes(key As String) As Aes
            Dim aes As Aes = Aes.Create()
            Using kdf As New Rfc2898DeriveBytes(If(key, String.Empty), Encoding.UTF8.GetBytes("Landador.Common"), 1000)
                aes.Key = kdf.GetBytes(32)
            End Using
            Return aes
        End Function

    End Module

End Namespace
