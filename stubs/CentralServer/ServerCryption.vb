' Stands in for the central message server (the maker's, absent): its side of the encryption the
' client does. PGP (through the SecureBlackbox stand-in, which hands on to BouncyCastle) for the
' key exchange and the requests, the client's gzip packing (Base64 of a 4-byte length and the gzip
' data) and the client's AES for the symmetric (portable) requests.
Imports System.IO
Imports System.IO.Compression
Imports System.Security.Cryptography
Imports System.Text

Public Class ServerCryption

    ''' <summary>
    ''' A new PGP key pair, both halves as Base64 of the saved key, as the client makes its own.
    ''' </summary>
    Public Shared Sub CrteKeyPair(ByRef pubKeyStrng As String, ByRef pvtKeyStrng As String)
        Dim pvtKey As New SBPGPKeys.TElPGPSecretKey()
        pvtKey.Generate("", 2048, 3, 2048, 16, "centralserver", 0)
        Using memstrm As New MemoryStream()
            pvtKey.SaveToStream(memstrm, False)
            pvtKeyStrng = Convert.ToBase64String(memstrm.ToArray())
        End Using
        Using memstrm As New MemoryStream()
            pvtKey.PublicKey.SaveToStream(memstrm, False)
            pubKeyStrng = Convert.ToBase64String(memstrm.ToArray())
        End Using
    End Sub

    ''' <summary>
    ''' Encrypts to the public key (Base64 of the key); Nothing when that fails.
    ''' </summary>
    Public Shared Function EncryptByKey(ByVal inputStrng As String, ByVal pubKey As String) As String
        Try
            Dim encKey As New SBPGPKeys.TElPGPPublicKey()
            Using keyStrm As New MemoryStream(Convert.FromBase64String(pubKey))
                encKey.LoadFromStream(keyStrm)
            End Using
            Dim keyring As New SBPGPKeys.TElPGPKeyring()
            keyring.AddPublicKey(encKey)

            Dim enc As New SBPGP.TElPGPWriter()
            enc.Armor = False
            enc.Compress = False
            enc.EncryptionType = SBPGP.TSBPGPEncryptionType.etPublicKey
            enc.Protection = SBPGPConstants.TSBPGPProtectionType.ptLow
            enc.SymmetricKeyAlgorithm = 3
            enc.Timestamp = DateTime.Now
            enc.UseNewFeatures = False
            enc.UseOldPackets = False
            enc.EncryptingKeys = keyring
            Using plain As New MemoryStream(Encoding.Default.GetBytes(inputStrng)), encrypted As New MemoryStream()
                enc.Encrypt(plain, encrypted, 0)
                Return Convert.ToBase64String(encrypted.ToArray())
            End Using
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Decrypts with the secret key (Base64 of the key); Nothing when that fails, as for a message
    ''' encrypted to another key.
    ''' </summary>
    Public Shared Function DecryptByKey(ByVal encStrng As String, ByVal pvtKey As String) As String
        Try
            Dim secKey As New SBPGPKeys.TElPGPSecretKey()
            Using keyStrm As New MemoryStream(Convert.FromBase64String(pvtKey))
                secKey.LoadFromStream(keyStrm)
            End Using
            Dim keyring As New SBPGPKeys.TElPGPKeyring()
            keyring.AddSecretKey(secKey)

            Dim dec As New SBPGP.TElPGPReader()
            dec.DecryptingKeys = keyring
            Using encrypted As New MemoryStream(Convert.FromBase64String(encStrng)), plain As New MemoryStream()
                dec.OutputStream = plain
                dec.DecryptAndVerify(encrypted, 0)
                Return Encoding.Default.GetString(plain.ToArray())
            End Using
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    Public Shared Function ComprssStrng(ByVal text As String) As String
        Dim buffer As Byte() = Encoding.UTF8.GetBytes(text)
        Using memoryStream As New MemoryStream()
            Using gZipStream As New GZipStream(memoryStream, CompressionMode.Compress, True)
                gZipStream.Write(buffer, 0, buffer.Length)
            End Using
            Dim compressedData As Byte() = memoryStream.ToArray()
            Dim gZipBuffer As Byte() = New Byte(compressedData.Length + 4 - 1) {}
            System.Buffer.BlockCopy(compressedData, 0, gZipBuffer, 4, compressedData.Length)
            System.Buffer.BlockCopy(BitConverter.GetBytes(buffer.Length), 0, gZipBuffer, 0, 4)
            Return Convert.ToBase64String(gZipBuffer)
        End Using
    End Function

    Public Shared Function DecomprssStrng(ByVal compressedText As String) As String
        Dim gZipBuffer As Byte() = Convert.FromBase64String(compressedText)
        Dim dataLength As Integer = BitConverter.ToInt32(gZipBuffer, 0)
        Using memoryStream As New MemoryStream(gZipBuffer, 4, gZipBuffer.Length - 4), output As New MemoryStream()
            Using gZipStream As New GZipStream(memoryStream, CompressionMode.Decompress)
                gZipStream.CopyTo(output)
            End Using
            Return Encoding.UTF8.GetString(output.ToArray(), 0, Math.Min(dataLength, CInt(output.Length)))
        End Using
    End Function

    ''' <summary>
    ''' The client's AES: the key is the MD5 of the password twice (overlapping by one byte), ECB.
    ''' </summary>
    Private Shared Function CreateAes(ByVal pass As String) As RijndaelManaged
        Dim hash As Byte()
        Using md5 As New MD5CryptoServiceProvider()
            hash = md5.ComputeHash(Encoding.ASCII.GetBytes(pass))
        End Using
        Dim bytes(31) As Byte
        Array.Copy(hash, 0, bytes, 0, 16)
        Array.Copy(hash, 0, bytes, 15, 16)
        Dim aes As New RijndaelManaged()
        aes.Key = bytes
        aes.Mode = CipherMode.ECB
        Return aes
    End Function

    Public Shared Function AES_Encrypt(ByVal input As String, ByVal pass As String) As String
        Using aes As RijndaelManaged = CreateAes(pass)
            Dim buffer As Byte() = Encoding.ASCII.GetBytes(input)
            Return Convert.ToBase64String(aes.CreateEncryptor().TransformFinalBlock(buffer, 0, buffer.Length))
        End Using
    End Function

    ''' <summary>
    ''' False when the input does not decrypt with this password.
    ''' </summary>
    Public Shared Function AES_Decrypt(ByVal input As String, ByVal pass As String, ByRef retStr As String) As Boolean
        Try
            Using aes As RijndaelManaged = CreateAes(pass)
                Dim buffer As Byte() = Convert.FromBase64String(input)
                retStr = Encoding.ASCII.GetString(aes.CreateDecryptor().TransformFinalBlock(buffer, 0, buffer.Length))
            End Using
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

End Class
