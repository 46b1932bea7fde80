' Encrypts outgoing text to the server's OpenPGP public key and decrypts incoming text with the
' client's secret key, using the SecureBlackbox PGP classes. Keys and the session string sit in
' fields, loaded lazily from MySettings, and are created or fetched from the remote object when
' absent. Init does this under a lock and must succeed before Encrypt can run, while Decrypt calls
' it only when the client secret key is missing. Keys travel as base64 of binary key packets, and
' ciphertext as base64 of an unarmored PGP message. The ByKey variants skip Init and use the key
' passed to them.
Imports System.IO
Imports System.Text
Imports SBPGP
Imports SBPGPConstants
Imports SBPGPKeys
Imports System.Threading
Imports System.Security.Cryptography

<System.Runtime.InteropServices.ComVisible(False)> _
Public Class Cryption

    ''' <summary>
    ''' Loaded, fetched and saved together with the server public key; this class only stores it and
    ''' never reads its content.
    ''' </summary>
    Public pubKeySvrTme As String
    ''' <summary>
    ''' Base64 key strings, empty until Init loads or obtains them, then reused by every later call
    ''' on this instance.
    ''' </summary>
    Protected pubKeySvr As String
    Protected pubKeyClient As String
    Protected pvtKeyClient As String

    ''' <summary>
    ''' Fills each empty key field and the session string from settings, then repairs whatever is
    ''' still missing: first a new client key pair with a new session string, then the server public
    ''' key. Returns "1" when ready, Nothing when the remote call set errMsg, and otherwise a
    ''' readable error text.
    ''' </summary>
    Private Function Init(ByVal sessn As Session, ByVal remObj As MsgCompRemObj.Itf, ByRef errMsg As String) As String
        ' Locks the instance so concurrent calls do not load or generate keys twice.
        SyncLock Me
            Dim mstt As New MySettings()
            If pubKeyClient = "" Then
                pubKeyClient = mstt.LoadPubKeyClient()
            End If
            If pvtKeyClient = "" Then
                pvtKeyClient = mstt.LoadPvtKeyClient()
            End If
            If pubKeySvr = "" Then
                pubKeySvr = mstt.LoadPubKeySvr()
            End If
            If pubKeySvrTme = "" Then
                pubKeySvrTme = mstt.LoadPubKeySvrTme()
            End If

            If sessn.snStr = "" Then
                sessn.snStr = mstt.LoadSnStr()
            End If

            ' A missing key half or session string forces a fresh pair, because the session is
            ' requested with the client public key; both halves are saved before the request, so
            ' they persist even if it fails.
            If pubKeyClient = "" Or pvtKeyClient = "" Or sessn.snStr = "" Then
                Dim newPubKey As String = ""
                Dim newPvtKey As String = ""
                CrteKeyPair(newPubKey, newPvtKey)
                If newPubKey = "" Or newPvtKey = "" Then
                    Return "unable to create client key pair"
                End If
                pubKeyClient = newPubKey
                pvtKeyClient = newPvtKey
                mstt.SvePubKeyClient(pubKeyClient)
                mstt.SvePvtKeyClient(pvtKeyClient)
                Try
                    sessn.snStr = sessn.GetSnStr(remObj, pubKeyClient, errMsg)
                Catch ex As Exception
                    Return "unable to get SnStr from Server" & Environment.NewLine & errMsg
                End Try
                ' Returns Nothing rather than text, so callers take the server's reason from
                ' errMsg.
                If errMsg <> "" Then
                    Return Nothing
                End If
            End If

            ' GetPubKeySvr hands the key fields to remObj.GetPubKeys, and on a result of 1
            ' whatever those fields now hold is persisted.
            If pubKeySvr = "" Then
                If Me.GetPubKeySvr(sessn.snStr, remObj, errMsg) = 1 Then
                    mstt.SvePubKeySvr(pubKeySvr)
                    mstt.SvePubKeySvrTme(pubKeySvrTme)
                Else
                    Return "unable to get PublicKey from Server" & Environment.NewLine & errMsg
                End If
            End If
            Return "1"
        End SyncLock
    End Function
    ''' <summary>
    ''' Init for the WCF client, which holds no session of its own: the session string is Shared.
    ''' </summary>
    Public Function Init(ByVal remObj As MsgCompRemObj.Itf, ByRef errMsg As String) As String
        Return Init(New Session, remObj, errMsg)
    End Function
    ''' <summary>
    ''' Retries the remote key request using counts from config.ini, with defaults from
    ''' IniDefaultValues. With 3 tries and 5 seconds it makes up to 3 calls and sleeps 5 s before
    ''' the second and third, 10 s in total at most. A non-empty errMsg ends it at once with 0, and
    ''' a tries value of 0 or less makes no call and returns 0. After an exception it shows a
    ''' message box and returns the default 0.
    ''' </summary>
    Private Function GetPubKeySvr(ByVal snStr As String, ByVal remObj As MsgCompRemObj.Itf, ByRef errMsg As String) As Integer
        Dim defaltVals As New IniDefaultValues
        Dim success As Integer
        Dim tries As Integer
        Dim tls As New Tools
        tries = 0
        success = 0
        Dim confPath = tls.GetConfigPath
        Dim tries2getPubKey As Integer = tls.GetIniVal("config.ini", "Client", "Public Key request tries", defaltVals.GetTries2getPubKey, confPath)
        Dim time2getPubKey As Integer = tls.GetIniVal("config.ini", "Client", "Public Key request waiting time(sec.)", defaltVals.GetTime2getPubKey, confPath)
        Try
            While success <> 1 And tries < tries2getPubKey
                If tries > 0 Then
                    Thread.Sleep(time2getPubKey * 1000)
                End If
                success = remObj.GetPubKeys(snStr, pubKeyClient, pubKeySvr, pubKeySvrTme, errMsg)
                tries += 1
                If errMsg <> "" Then
                    Return 0
                End If
            End While
            Return success
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Function
    ''' <summary>
    ''' Clears the stored and the cached server key so the next Init fetches it again; pubKeySvrTme
    ''' is left unchanged.
    ''' </summary>
    Public Sub EmptyPubKeySvr()
        SyncLock Me
            Dim mstt As New MySettings()
            mstt.SvePubKeySvr("")
            pubKeySvr = ""
        End SyncLock
    End Sub
    ''' <summary>
    ''' Generates a new PGP secret key and returns it and its public key as base64 through the ByRef
    ''' arguments. Any exception is swallowed and leaves the arguments as they were, so callers
    ''' detect failure by an empty result, as Init does.
    ''' </summary>
    Public Sub CrteKeyPair(ByRef pubKeyStrng As String, ByRef pvtKeyStrng As String)
        ' The library license is set at each entry point before any PGP class is used.
        SBUtils.__Global.SetLicenseKey("YOUR_SECUREBLACKBOX_LICENSE_KEY")
        Try
            Dim PGPKeyring As New TElPGPKeyring()
            'creating secret key
            Dim pvtKey As New TElPGPSecretKey()
            pvtKey.Generate("", 2048, 3, 2048, 16, "username", 0)
            PGPKeyring.AddSecretKey(pvtKey)
            Dim memstrm As New MemoryStream()
            Dim byts() As Byte
            pvtKey.SaveToStream(memstrm, False)    ' change this for other encodings
            memstrm.Seek(0, SeekOrigin.Begin)
            byts = memstrm.ToArray()
            pvtKeyStrng = Convert.ToBase64String(byts)
            memstrm.Close()
            memstrm.Dispose()
            byts = Nothing

            memstrm = New MemoryStream
            pvtKey.PublicKey.SaveToStream(memstrm, False) ' change this for other encodings
            memstrm.Seek(0, SeekOrigin.Begin)
            byts = memstrm.ToArray
            pubKeyStrng = Convert.ToBase64String(byts)
            memstrm.Close()
            memstrm.Dispose()

        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Builds a keyring holding one public key decoded from base64. Invalid base64 throws to the
    ''' caller, because decoding happens outside the Try, while a load failure returns an empty
    ''' keyring.
    ''' </summary>
    Private Function GetPubKeyring(ByVal pubKeyStrng As String) As TElPGPKeyring

        Dim memstrm As New MemoryStream
        Dim byts() As Byte = Convert.FromBase64String(pubKeyStrng)
        Dim pubkey As New TElPGPPublicKey()
        Dim pubkrng As New TElPGPKeyring
        Try
            memstrm.Write(byts, 0, byts.Length)
            memstrm.Flush()
            memstrm.Seek(0, SeekOrigin.Begin)
            pubkey.LoadFromStream(memstrm)
            pubkrng.AddPublicKey(pubkey)
            memstrm.Close()
            memstrm.Dispose()
        Catch ex As Exception
        End Try

        Return pubkrng
    End Function
    ''' <summary>
    ''' Makes sure the keys are ready through Init, then encrypts the text to the server public key.
    ''' When Init fails it returns Nothing if errMsg carries the reason and Init's error text
    ''' otherwise; any exception during encryption also yields Nothing.
    ''' </summary>
    Public Function Encrypt(ByVal inputStrng As String, ByVal sessn As Session, ByVal remObj As MsgCompRemObj.Itf, ByRef errMsg As String) As String

        Dim inittime As DateTime = DateTime.Now
        Dim chckStatus As String = Init(sessn, remObj, errMsg)
        If chckStatus <> "1" Then
            If errMsg <> "" Then
                Return Nothing
            End If
            Return chckStatus
        End If
        SBUtils.__Global.SetLicenseKey("YOUR_SECUREBLACKBOX_LICENSE_KEY")
        Try
            'encrypting
            Dim enc As New TElPGPWriter()
            Dim encStr As String
            Dim byts(), byfrmt() As Byte
            Dim encryptionKey As Long
            Dim memstrm, scrtmemstrm As MemoryStream
            memstrm = New MemoryStream
            scrtmemstrm = New MemoryStream
            encryptionKey = 0
            ' Encoding.Default is the machine's ANSI code page; Decrypt uses the same encoding, so
            ' text round-trips only between machines with matching code pages.
            byts = System.Text.Encoding.Default.GetBytes(inputStrng)
            encStr = ""
            memstrm.Write(byts, 0, byts.Length)
            memstrm.Flush()
            ' Rewinds after the write so the writer reads the plaintext from the start.
            memstrm.Seek(0, SeekOrigin.Begin)
            ' Armor off produces binary output, which is then carried as base64 instead.
            enc.Armor = False
            enc.ArmorHeaders.Clear()
            enc.ArmorHeaders.Add("Version: EldoS OpenPGPBlackbox (.NET edition)")
            enc.ArmorBoundary = "PGP MESSAGE"
            enc.Compress = False
            enc.EncryptionType = TSBPGPEncryptionType.etPublicKey
            enc.Protection = TSBPGPProtectionType.ptLow
            enc.Passphrases.Clear()
            enc.SymmetricKeyAlgorithm = 3
            enc.Timestamp = DateTime.Now
            enc.UseNewFeatures = False
            enc.UseOldPackets = False
            ' The keyring is rebuilt from the base64 field on every call.
            enc.EncryptingKeys = GetPubKeyring(pubKeySvr)
            enc.Encrypt(memstrm, scrtmemstrm, encryptionKey)
            scrtmemstrm.Seek(0, SeekOrigin.Begin)
            byfrmt = scrtmemstrm.ToArray()
            memstrm.Close()
            memstrm.Dispose()
            scrtmemstrm.Close()
            scrtmemstrm.Dispose()
            encStr = Convert.ToBase64String(byfrmt)
            Dim endtime As DateTime = DateTime.Now
            Dim spent As TimeSpan = endtime - inittime
            Return encStr
        Catch e As Exception
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Mirror of GetPubKeyring for a secret key: invalid base64 throws to the caller, and a load
    ''' failure returns an empty keyring.
    ''' </summary>
    Private Function GetPvtKeyring(ByVal pvtKeyStrng As String) As TElPGPKeyring
        Dim memstrm As New MemoryStream()
        Dim byts() As Byte = Convert.FromBase64String(pvtKeyStrng)
        Dim pvtkey As New TElPGPSecretKey()
        Dim pvtkrng As New TElPGPKeyring
        Try
            memstrm.Write(byts, 0, byts.Length)
            memstrm.Flush()
            memstrm.Seek(0, SeekOrigin.Begin)
            pvtkey.LoadFromStream(memstrm)
            pvtkrng.AddSecretKey(pvtkey)
            memstrm.Close()
            memstrm.Dispose()

        Catch ex As Exception

        End Try
        Return pvtkrng
    End Function
    ''' <summary>
    ''' Decrypts base64 ciphertext with the cached client secret key and calls Init only when that
    ''' key is empty. errMsg is taken by value, so a non-empty value passed in makes it return
    ''' Nothing.
    ''' </summary>
    Public Function Decrypt(ByVal encStrng As String, ByVal Sessn As Session, ByVal RemObj As MsgCompRemObj.Itf, ByVal errMsg As String) As String

        Dim inittime As DateTime = DateTime.Now
        If pvtKeyClient = Nothing Or pvtKeyClient = "" Then
            Init(Sessn, RemObj, errMsg)
        End If
        If errMsg <> "" Then
            Return Nothing
        End If
        SBUtils.__Global.SetLicenseKey("YOUR_SECUREBLACKBOX_LICENSE_KEY")
        Try
            'decrypting
            Dim byts() As Byte
            Dim byfrmt(), encbyts() As Byte
            Dim dec As New TElPGPReader()
            Dim decStr As String
            Dim scrtmemstrm, memstrm As MemoryStream
            scrtmemstrm = New MemoryStream
            memstrm = New MemoryStream
            encbyts = Convert.FromBase64String(encStrng)
            decStr = ""
            memstrm.Write(encbyts, 0, encbyts.Length)
            memstrm.Flush()
            memstrm.Seek(0, SeekOrigin.Begin)
            dec.DecryptingKeys = GetPvtKeyring(pvtKeyClient)
            dec.OutputStream = scrtmemstrm
            ' Because OutputStream is set, the plaintext is written to scrtmemstrm, which is
            ' rewound before it is read.
            dec.DecryptAndVerify(memstrm, 0)

            scrtmemstrm.Seek(0, SeekOrigin.Begin)
            byfrmt = scrtmemstrm.ToArray
            memstrm.Close()
            memstrm.Dispose()
            decStr = System.Text.Encoding.Default.GetString(byfrmt)

            Dim endtime As DateTime = DateTime.Now
            Dim spent As TimeSpan = endtime - inittime
            Return decStr
        Catch e As Exception
            Return Nothing
        End Try

    End Function
    ''' <summary>
    ''' Encrypts to the given base64 public key, as Encrypt does to the server key, but without
    ''' Init. Returns Nothing on an exception.
    ''' </summary>
    Public Function EncryptByKey(ByVal inputStrng As String, ByVal pubKeyStrng As String) As String
        SBUtils.__Global.SetLicenseKey("YOUR_SECUREBLACKBOX_LICENSE_KEY")
        Try
            Dim enc As New TElPGPWriter()
            Dim byts() As Byte = System.Text.Encoding.Default.GetBytes(inputStrng)
            ' Wrapping the array starts the stream at position 0, so no write and seek are needed
            ' as in Encrypt.
            Dim memstrm As New MemoryStream(byts)
            Dim scrtmemstrm As New MemoryStream
            enc.Armor = False
            enc.Compress = False
            enc.EncryptionType = TSBPGPEncryptionType.etPublicKey
            enc.Protection = TSBPGPProtectionType.ptLow
            enc.SymmetricKeyAlgorithm = 3
            enc.Timestamp = DateTime.Now
            enc.UseNewFeatures = False
            enc.UseOldPackets = False
            enc.EncryptingKeys = GetPubKeyring(pubKeyStrng)
            enc.Encrypt(memstrm, scrtmemstrm, 0)
            Return Convert.ToBase64String(scrtmemstrm.ToArray())
        Catch e As Exception
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Decrypts with the given base64 secret key, as Decrypt does with the client key, but without
    ''' Init. Returns Nothing on an exception, such as a message for another key.
    ''' </summary>
    Public Function DecryptByKey(ByVal encStrng As String, ByVal pvtKeyStrng As String) As String
        SBUtils.__Global.SetLicenseKey("YOUR_SECUREBLACKBOX_LICENSE_KEY")
        Try
            Dim dec As New TElPGPReader()
            Dim memstrm As New MemoryStream(Convert.FromBase64String(encStrng))
            Dim scrtmemstrm As New MemoryStream
            dec.DecryptingKeys = GetPvtKeyring(pvtKeyStrng)
            dec.OutputStream = scrtmemstrm
            dec.DecryptAndVerify(memstrm, 0)
            Return System.Text.Encoding.Default.GetString(scrtmemstrm.ToArray())
        Catch e As Exception
            Return Nothing
        End Try
    End Function
End Class
