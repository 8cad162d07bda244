' Provides two pairs of string transforms. Encriptar and Desencriptar apply TripleDES with a fixed
' key and IV held in the code and carry the ciphertext as Base64. EncTo64 and DesTo64 only convert
' ASCII bytes to and from Base64, with no key. The decoding functions return Nothing on any
' failure, while the encoding functions let exceptions propagate.
Imports System.Text
Imports System.Security
Imports System.Security.Cryptography

Module Encriptacion

    Public Function Encriptar(ByVal Input As String) As String

        Dim Key As Byte() = Convert.FromBase64String("cwzrVhTE1ds/D/aHKX1SEf/GIqwQbux5")
        Dim IV As Byte() = Encoding.ASCII.GetBytes("nyOMZP6V")
        Dim Buffer As Byte() = Encoding.UTF8.GetBytes(Input)
        Dim Tripledes As New TripleDESCryptoServiceProvider()
        Tripledes.Key = Key
        Tripledes.IV = IV
        ' The default CBC mode with PKCS7 padding rounds the output up to whole 8-byte blocks, so
        ' a 5-byte input becomes 8 bytes, or 12 Base64 characters.
        Return Convert.ToBase64String(Tripledes.CreateEncryptor().TransformFinalBlock(Buffer, 0, Buffer.Length))

    End Function

    Public Function Desencriptar(ByVal Input As String) As String

        Try

            Dim IV As Byte() = Encoding.ASCII.GetBytes("nyOMZP6V")
            Dim Key As Byte() = Convert.FromBase64String("cwzrVhTE1ds/D/aHKX1SEf/GIqwQbux5")
            Dim Buffer As Byte() = Convert.FromBase64String(Input)
            Dim Tripledes As New TripleDESCryptoServiceProvider()
            Tripledes.Key = Key
            Tripledes.IV = IV
            ' Bad Base64, a wrong key or bad padding throws here and is caught below, returning
            ' Nothing.
            Return Encoding.UTF8.GetString(Tripledes.CreateDecryptor().TransformFinalBlock(Buffer, 0, Buffer.Length))

        Catch ex As Exception
            Return Nothing
        End Try

    End Function

    Public Function EncTo64(ByVal Input As String) As String
        Dim bytToConvert() As Byte
        ' ASCII turns non-ASCII characters into '?', so "ñ" does not survive a round trip.
        bytToConvert = System.Text.Encoding.ASCII.GetBytes(Input)
        'Encrypt
        Return Convert.ToBase64String(bytToConvert)
    End Function

    Public Function DesTo64(ByVal Input As String) As String
        Try
            'Decrypt
            Dim bytDeconvert() As Byte
            Dim tmpstr As String = Input

            bytDeconvert = Convert.FromBase64String(tmpstr)
            tmpstr = System.Text.Encoding.ASCII.GetString(bytDeconvert)

            Return tmpstr
        Catch ex As Exception
            Return Nothing
        End Try

    End Function

End Module
