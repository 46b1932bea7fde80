' Packs text for transport and protects it with OpenPGP through the SecureBlackbox library.
' ComprssStrng gzips UTF-8 text behind a four-byte length prefix and Base64-encodes the result,
' and DecomprssStrng reverses exactly that layout. EncryptByKey encrypts with a Base64 public key,
' building a new keyring on each call. DecryptByKey uses a private keyring that is built once and
' then shared by every instance through a shared field. CrteKeyPair produces the Base64 key
' strings that those two methods take.
Imports System.Convert
Imports System.Text
Imports System.IO
Imports System.IO.Compression
Public Class Cryption
    ''' <summary>
    ''' Shared cache filled by the first successful GetPvtKeyring call. After that, every
    ''' DecryptByKey uses this keyring whatever key string it is given.
    ''' </summary>
    Private Shared pvtKeyring As SBPGPKeys.TElPGPKeyring = Nothing

#Region "string compression"
    ''' <summary>
    ''' Expects Base64 of a four-byte length prefix, in the byte order BitConverter uses, followed
    ''' by gzip data, as ComprssStrng writes it. Bad Base64, or fewer than four decoded bytes,
    ''' throws here and is not caught.
    ''' </summary>
    Public Function DecomprssStrng(ByVal compressedText As String) As String
        Dim gZipBuffer As Byte() = Convert.FromBase64String(compressedText)
        Using ms As New MemoryStream()
            ' The prefix is the uncompressed UTF-8 byte count, and it bounds how much is read back
            ' below.
            Dim dataLength As Integer = BitConverter.ToInt32(gZipBuffer, 0)
            If dataLength < 0 Then Throw New InvalidDataException("Invalid length prefix in compressed data")
            ms.Write(gZipBuffer, 4, gZipBuffer.Length - 4)

            ' Rewinds after writing, otherwise the GZipStream would start at the end and read
            ' nothing.
            ms.Position = 0
            Using output As New MemoryStream()
                Using zipStream As New GZipStream(ms, CompressionMode.Decompress)
                    ' Wir lesen die Bytes aus dem Stream und geben sie direkt wieder zurück.
                    Dim chunk As Byte() = New Byte(4095) {}
                    Dim remaining As Integer = dataLength
                    While remaining > 0
                        ' Each read asks for at most 4096 bytes and never more than is still owed,
                        ' so the output stops at the prefix length.
                        Dim readCount As Integer = zipStream.Read(chunk, 0, Math.Min(chunk.Length, remaining))
                        ' If the gzip data ends early, the loop stops and the shorter text is
                        ' returned instead of failing.
                        If readCount <= 0 Then Exit While
                        output.Write(chunk, 0, readCount)
                        remaining -= readCount
                    End While
                End Using

                Return Encoding.UTF8.GetString(output.ToArray())
            End Using
        End Using
    End Function

#End Region

#Region "decrypt"

    ''' <summary>
    ''' The Base64 ciphertext goes into a memory stream and is decrypted with the cached private
    ''' keyring into a second stream. The plaintext bytes then become text with Encoding.Default,
    ''' the encoding EncryptByKey uses. Any failure returns Nothing without logging here; this
    ''' covers bad Base64, a wrong key, or a keyring that cannot be built.
    ''' </summary>
    Public Function DecryptByKey(ByVal encStrng As String, ByVal pvtKey As String) As String
        Dim startTime As Date = Date.Now
        SBUtils.__Global.SetLicenseKey("<SECUREBLACKBOX-LICENSE-KEY>")
        Try
            Dim en As Encoding = Encoding.Default
            Dim encrpytedData As Byte()
            Dim reader As New SBPGP.TElPGPReader()
            Dim encrpytedStrngStream As New MemoryStream()
            Dim decrpytedDataStream As New MemoryStream()
            Dim barr1() As Byte
            Dim decryptedStrng As String = ""

            encrpytedData = FromBase64String(encStrng)
            encrpytedStrngStream.Write(encrpytedData, 0, encrpytedData.Length)
            encrpytedStrngStream.Flush()
            encrpytedStrngStream.Seek(0, SeekOrigin.Begin)

            ' The key string only matters while the shared keyring is still empty.
            reader.DecryptingKeys = GetPvtKeyring(pvtKey)
            reader.OutputStream = decrpytedDataStream
            reader.DecryptAndVerify(encrpytedStrngStream, 0)

            decrpytedDataStream.Seek(0, SeekOrigin.Begin)
            barr1 = decrpytedDataStream.ToArray()
            encrpytedStrngStream.Close()
            encrpytedStrngStream.Dispose()
            decryptedStrng = en.GetString(barr1)

            Dim endTime As Date = Date.Now
            Dim timespend As TimeSpan = endTime - startTime

            DecryptByKey = decryptedStrng
        Catch ex As Exception
            DecryptByKey = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Builds the shared keyring under a lock on the class type, so concurrent first calls load the
    ''' key only once. A failed load resets the field to Nothing and rethrows, so the next call
    ''' tries again with the key it is given.
    ''' </summary>
    Private Function GetPvtKeyring(pvtKeyStrng As String) As SBPGPKeys.TElPGPKeyring
        SyncLock GetType(Cryption)
            If pvtKeyring Is Nothing Then
                ' An empty keyring goes into the field first because GetNewPvtKeyring adds the key
                ' to this shared field, not to a local.
                pvtKeyring = New SBPGPKeys.TElPGPKeyring
                Try
                    pvtKeyring = GetNewPvtKeyring(pvtKeyStrng)
                Catch
                    pvtKeyring = Nothing
                    Throw
                End Try
            End If
        End SyncLock
        Return pvtKeyring
    End Function

    ''' <summary>
    ''' A Base64 error is thrown before the Try and is not logged here. Load errors are logged and
    ''' rethrown.
    ''' </summary>
    Private Function GetNewPvtKeyring(pvtKeyStrng As String) As SBPGPKeys.TElPGPKeyring
        Dim pvtKeyStream As New MemoryStream
        Dim key As SBPGPKeys.TElPGPSecretKey
        Dim barr1 As Byte() = System.Convert.FromBase64String(pvtKeyStrng)
        key = New SBPGPKeys.TElPGPSecretKey
        Try
            pvtKeyStream.Write(barr1, 0, barr1.Length)
            pvtKeyStream.Flush()
            pvtKeyStream.Seek(0, SeekOrigin.Begin)
            key.LoadFromStream(pvtKeyStream)

            pvtKeyring.AddSecretKey(key)
            pvtKeyStream.Close()
            pvtKeyStream.Dispose()
        Catch ex As Exception
            Glob.Log("Error in GetNewPvtKeyring")
            Throw
        End Try
        Return pvtKeyring
    End Function

#End Region

#Region "encrypt"

    ''' <summary>
    ''' Reverse of DecryptByKey: the text becomes bytes with Encoding.Default and is encrypted for
    ''' the given public key. The binary result is returned as Base64, and errors are logged and
    ''' yield Nothing.
    ''' </summary>
    Public Function EncryptByKey(ByVal inputStrng As String, ByVal pubKey As String) As String
        Dim startTime As Date = Date.Now
        SBUtils.__Global.SetLicenseKey("<SECUREBLACKBOX-LICENSE-KEY>")
        Try
            Dim en As Encoding = Encoding.Default
            Dim pgpWriter As SBPGP.TElPGPWriter = New SBPGP.TElPGPWriter
            Dim clearTextStrngStream As New MemoryStream()
            Dim encrpytedDataStream As New MemoryStream()

            Dim barr2() As Byte = en.GetBytes(inputStrng)
            Dim encryptedStrng As String = ""

            clearTextStrngStream.Write(barr2, 0, barr2.Length)
            clearTextStrngStream.Flush()
            clearTextStrngStream.Seek(0, SeekOrigin.Begin)

            ' Without armor the writer produces binary output, which is why Base64 is applied at
            ' the end.
            pgpWriter.Armor = False
            pgpWriter.ArmorHeaders.Clear()
            pgpWriter.ArmorHeaders.Add("Version: EldoS OpenPGPBlackbox (.NET edition)")
            pgpWriter.ArmorBoundary = "PGP MESSAGE"
            pgpWriter.Compress = False
            pgpWriter.EncryptionType = SBPGP.TSBPGPEncryptionType.etPublicKey
            pgpWriter.Protection = SBPGPConstants.TSBPGPProtectionType.ptLow
            pgpWriter.Passphrases.Clear()
            pgpWriter.SymmetricKeyAlgorithm = 3
            pgpWriter.Timestamp = Date.Now
            pgpWriter.UseNewFeatures = False
            pgpWriter.UseOldPackets = False
            pgpWriter.EncryptingKeys = GetPubKeyring(pubKey)
            pgpWriter.Encrypt(clearTextStrngStream, encrpytedDataStream, 0)

            encrpytedDataStream.Seek(0, SeekOrigin.Begin)
            Dim barr3 As Byte()
            barr3 = encrpytedDataStream.ToArray()
            clearTextStrngStream.Close()
            clearTextStrngStream.Dispose()

            encrpytedDataStream.Close()
            encrpytedDataStream.Dispose()
            encryptedStrng = System.Convert.ToBase64String(barr3)

            Dim endTime As Date = Date.Now
            Dim timespend As TimeSpan = endTime - startTime

            EncryptByKey = encryptedStrng
        Catch ex As Exception
            Glob.Log("Error in EncryptByKey")
            EncryptByKey = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Load errors are swallowed, so a bad key leaves the returned keyring empty. A Base64 error in
    ''' the key string is raised before the Try and reaches the handler in EncryptByKey.
    ''' </summary>
    Private Function GetPubKeyring(pubKeyStrng As String) As SBPGPKeys.TElPGPKeyring
        Dim pubKeyStream As New MemoryStream
        Dim key As SBPGPKeys.TElPGPPublicKey
        Dim barr1 As Byte() = System.Convert.FromBase64String(pubKeyStrng)
        key = New SBPGPKeys.TElPGPPublicKey
        Dim pubKeyring As New SBPGPKeys.TElPGPKeyring
        Try
            pubKeyStream.Write(barr1, 0, barr1.Length)
            pubKeyStream.Flush()
            pubKeyStream.Seek(0, SeekOrigin.Begin)
            key.LoadFromStream(pubKeyStream)

            pubKeyring.AddPublicKey(key)
            pubKeyStream.Close()
            pubKeyStream.Dispose()
        Catch ex As Exception
        End Try
        Return pubKeyring
    End Function

#End Region

#Region "keys"

    ''' <summary>
    ''' Makes a new server key pair. Both keys come back as Base64 of the saved key bytes; the
    ''' private key is what DecryptByKey takes, the public key what clients encrypt with.
    ''' </summary>
    Public Sub CrteKeyPair(ByRef pubKeyStrng As String, ByRef pvtKeyStrng As String)
        SBUtils.__Global.SetLicenseKey("<SECUREBLACKBOX-LICENSE-KEY>")
        Try
            Dim pvtKey As New SBPGPKeys.TElPGPSecretKey
            pvtKey.Generate("", 2048, 3, 2048, 16, "usersvr", 0)

            Dim pvtKeyStream As New MemoryStream
            pvtKey.SaveToStream(pvtKeyStream, False)
            ' Results reach the caller only through the ByRef arguments. If an exception is caught
            ' and logged, any argument not yet assigned keeps its incoming value.
            pvtKeyStrng = System.Convert.ToBase64String(pvtKeyStream.ToArray())
            pvtKeyStream.Close()

            Dim pubKeyStream As New MemoryStream
            pvtKey.PublicKey.SaveToStream(pubKeyStream, False)
            pubKeyStrng = System.Convert.ToBase64String(pubKeyStream.ToArray())
            pubKeyStream.Close()
        Catch ex As Exception
            Glob.Log("Error in CrteKeyPair")
        End Try
    End Sub

#End Region

    ''' <summary>
    ''' Writes the layout DecomprssStrng expects: a four-byte length prefix followed by the gzip
    ''' bytes, all as Base64.
    ''' </summary>
    Public Function ComprssStrng(ByVal text As String) As String
        Dim textBytes As Byte() = Encoding.UTF8.GetBytes(text)
        Dim gZipBuffer As Byte()
        Dim compressedStream As New MemoryStream()
        ' The final True keeps compressedStream open after the GZipStream is disposed. That
        ' disposal at End Using writes the gzip trailer, so the stream is read only afterwards.
        Using zipStream As New GZipStream(compressedStream, CompressionMode.Compress, True)
            zipStream.Write(textBytes, 0, textBytes.Length)
        End Using

        compressedStream.Position = 0

        ' VB array bounds are upper indexes, so Length - 1 gives exactly Length bytes. Likewise, +
        ' 3 below leaves room for the gzip bytes plus four prefix bytes.
        gZipBuffer = New Byte(compressedStream.Length - 1) {}
        compressedStream.Read(gZipBuffer, 0, gZipBuffer.Length)

        Dim finalBuffer As Byte() = New Byte(gZipBuffer.Length + 3) {}
        Buffer.BlockCopy(gZipBuffer, 0, finalBuffer, 4, gZipBuffer.Length)
        ' The prefix counts UTF-8 bytes, not characters: "äb" is two characters but three bytes,
        ' so the prefix holds 3.
        Buffer.BlockCopy(BitConverter.GetBytes(textBytes.Length), 0, finalBuffer, 0, 4)
        Return Convert.ToBase64String(finalBuffer)
    End Function
End Class
