Imports System.Security.Cryptography
Imports System.Text.Encoding

''' <summary>
''' AES helpers whose key comes from an MD5 hash of the ASCII bytes of the pass string. Both methods
''' must derive the key the same way.
''' </summary>
Public Class SymmetricCryption

    Public Shared Function AES_Encrypt(ByVal input As String, ByVal pass As String) As String
        Dim AES As New RijndaelManaged
        Dim Output As String
        Dim Hash_AES As New MD5CryptoServiceProvider
        Dim hash As Byte()

        ' Holds a 32-byte key. Hash bytes 0–15 fill indexes 0–15, then the second copy writes them
        ' again at 15–30. That overwrites index 15 with hash byte 0 and leaves index 31 unset.
        Dim bytes(31) As Byte
        Try
            hash = Hash_AES.ComputeHash(System.Text.Encoding.ASCII.GetBytes(pass))


            Array.Copy(hash, 0, bytes, 0, 16)
            Array.Copy(hash, 0, bytes, 15, 16)
            AES.Key = bytes
            ' ECB with the default padding of the managed Rijndael class. The 32-byte key selects
            ' a 256-bit key.
            AES.Mode = Security.Cryptography.CipherMode.ECB
            Dim aesEncryptor As ICryptoTransform = AES.CreateEncryptor
            ' ASCII encoding replaces characters outside 0–127 with "?".
            Dim Buffer As Byte() = System.Text.ASCIIEncoding.ASCII.GetBytes(input)
            Output = System.Convert.ToBase64String(aesEncryptor.TransformFinalBlock(Buffer, 0, Buffer.Length))

        Catch ex As Exception
            ' Any exception yields an empty string instead of ciphertext.
            Output = ""
        End Try

        Return Output

    End Function
    ''' <summary>
    ''' Success is reported through the return value and the plaintext through retStr. On failure
    ''' retStr keeps its incoming value.
    ''' </summary>
    Public Shared Function AES_Decrypt(ByVal input As String, ByVal pass As String, ByRef retStr As String) As Boolean
        Dim AES As New RijndaelManaged
        Dim Hash_AES As New MD5CryptoServiceProvider
        Dim hash As Byte()
        Dim ret As Boolean

        Dim bytes(31) As Byte

        Try
            hash = Hash_AES.ComputeHash(System.Text.Encoding.ASCII.GetBytes(pass))


            Array.Copy(hash, 0, bytes, 0, 16)
            Array.Copy(hash, 0, bytes, 15, 16)
            AES.Key = bytes
            AES.Mode = Security.Cryptography.CipherMode.ECB
            Dim aesDecryptor As ICryptoTransform = AES.CreateDecryptor
            Dim Buffer As Byte() = System.Convert.FromBase64String(input)
            retStr = System.Text.ASCIIEncoding.ASCII.GetString(aesDecryptor.TransformFinalBlock(Buffer, 0, Buffer.Length))

            ret = True
        Catch ex As Exception

            ret = False
        End Try
        Return ret

    End Function

End Class
