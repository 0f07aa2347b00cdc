Imports System.Security.Cryptography
' class for Triple DES encryption and decryption

Friend NotInheritable Class Japon

    ' define the triple des provider
    Private TripleDes As New TripleDESCryptoServiceProvider

    ''' <summary>
    ''' SHA-1 gives 20 bytes, and ReDim Preserve cuts or zero-pads them to length. For a 24-byte key
    ''' the last 4 bytes are zero; for an 8-byte IV the first 8 hash bytes are kept.
    ''' </summary>
    Private Function TruncateHash(ByVal key As String, _
     ByVal length As Integer) As Byte()

        Dim sha1 As New SHA1CryptoServiceProvider

        ' Hash the key 

        Dim keyBytes() As Byte = _
         System.Text.Encoding.Unicode.GetBytes(key)
        Dim hash() As Byte = sha1.ComputeHash(keyBytes)

        ' Truncate or pad the hash 

        ReDim Preserve hash(length - 1)
        Return hash
    End Function

    ' Initialize the crypto provider.
    Sub New(ByVal key As String)

        TripleDes.Key = TruncateHash(key, TripleDes.KeySize \ 8)
        ' The IV depends on no input, so decrypting needs only the same key string that was used
        ' to encrypt.
        TripleDes.IV = TruncateHash("", TripleDes.BlockSize \ 8)
    End Sub

    ''' <summary>
    ''' Encrypts the UTF-16 bytes of sIn and returns them as Base64. Any exception returns a fixed
    ''' marker string instead of throwing.
    ''' </summary>
    Friend Function Scrii(ByVal sIn As String) As String


        Try
            Dim plainText As Byte() = System.Text.Encoding.Unicode.GetBytes(sIn)
            Dim ms As New System.IO.MemoryStream

            Dim encStream As New CryptoStream(ms, TripleDes.CreateEncryptor(), System.Security.Cryptography.CryptoStreamMode.Write)

            encStream.Write(plainText, 0, plainText.Length)
            encStream.FlushFinalBlock()

            Return Convert.ToBase64String(ms.ToArray)
        Catch
            Return "Hdhy%^JKLJ;LKJ;KIYUOIUYIUYIUY"
        End Try
    End Function

    ''' <summary>
    ''' Reverses Scrii. Invalid Base64 or bad padding from a wrong key lands in Catch and returns
    ''' the same marker string, so callers must compare against it to detect failure.
    ''' </summary>
    Friend Function Otcrii(ByVal sEin As String) As String

        Try
            Dim plainText As Byte() = Convert.FromBase64String(sEin)
            Dim ms As New System.IO.MemoryStream
            Dim decStream As New CryptoStream(ms, _
          TripleDes.CreateDecryptor(), _
           System.Security.Cryptography.CryptoStreamMode.Write)


            decStream.Write(plainText, 0, plainText.Length)
            decStream.FlushFinalBlock()

            Return System.Text.Encoding.Unicode.GetString(ms.ToArray)
        Catch
            Return "Hdhy%^JKLJ;LKJ;KIYUOIUYIUYIUY"
        End Try

    End Function

End Class
